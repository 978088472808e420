' Animates a pair of eyes on a Windows Mobile form whose pupils follow the device's tilt. On load
' the form records the screen orientation, picks a portrait or landscape layout and background,
' and starts a timer once an accelerometer is obtained. Each tick reads the gravity vector,
' divides X and Y by its length and passes them to yeux2. yeux2 builds one eye from three images
' and draws it twice straight onto the form. Tapping switches between portrait and landscape, and
' Quit restores the orientation found at start.
Imports Sensors
Imports Microsoft.WindowsCE.Forms
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Imaging

Public Class AmigaLook

    Inherits System.Windows.Forms.Form

    Protected WithEvents CapteurMouvement As Sensors.IGSensor

    ''' <summary>
    ''' The form's own drawing surface, created once at load. OnPaint and yeux2 both draw through
    ''' it, so the eyes are painted directly rather than through the paint cycle.
    ''' </summary>
    Dim Wgraphics As Graphics
    Dim Tgraphics As Graphics

    Dim Fondecran As Bitmap
    Dim fond As Bitmap
    Dim Fondscope As Bitmap
    Dim Colonne As Bitmap
    Dim ColonneTrait As Bitmap
    ''' <summary>
    ''' Shared colour-key attributes. yeux2 resets the key from an image's top-left pixel before
    ''' blending, so that pixel colour becomes transparent.
    ''' </summary>
    Dim Transparency As New ImageAttributes
    Public Shared InitialOrientation As ScreenOrientation

    Dim old As Integer
    Dim pas As Integer = 1
    Dim lum As Integer = 1
    Dim luma As Integer = 0
    Dim lumancien As Integer = 0
    Dim passage As Integer = 0


    Dim RAYON As Integer = 320
    Dim XCENTRE As Integer = 400
    Dim X2CENTRE As Integer = 200
    Dim YCENTRE As Integer = 370

    Dim Wscope As Integer = 322
    Dim HScope As Integer = 201

    ''' <summary>
    ''' Top-left corners of the two eyes on screen. InitVertical and InitHorizontal overwrite these,
    ''' placing the second eye decalage pixels to the right of the first.
    ''' </summary>
    Dim XDyeux1 As Integer = 50
    Dim YDyeux1 As Integer = 350
    Dim XFyeux1 As Integer = 50
    Dim YFyeux1 As Integer = 350
    Dim XDyeux2 As Integer = 50
    Dim YDyeux2 As Integer = 350
    ''' <summary>
    ''' largeur is the eye size, Nlargeur the pupil disc inside it and Clargeur the centre dot
    ''' inside the pupil. yeux2 takes its offset ranges from the differences between them.
    ''' </summary>
    Dim largeur As Integer = 50
    Dim Nlargeur As Integer = 50
    Dim Clargeur As Integer = 30
    Dim hauteur As Integer = 350
    Dim XnDyeux1 As Integer = 50
    Dim YnDyeux1 As Integer = 350
    Dim XnDyeux2 As Integer = 50
    Dim YnDyeux2 As Integer = 350
    Dim decalage As Integer = 220

    Dim Htotal As Integer = 300
    Dim Wtotal As Integer = 480
    Dim tableau As New Bitmap(Wscope, HScope)
    Dim Wpen As New Pen(Color.White, 3)
    Dim Fondoeil As Bitmap
    Dim pupille As Bitmap
    Dim oeils As Bitmap
    Dim oeilsBK As Bitmap


    Const base As Integer = 30
    Const pi2 As Double = Math.PI
    Const Radian As Double = Math.PI / 180
    Const Coeff As Double = 0.631578947368421



    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' Repaints only the background dial; the eyes return on the next timer tick.
        Wgraphics.DrawImage(Fondecran, 0, 0)


    End Sub

    Private Sub InitVertical()
        ' After a tap switches layout, the previous bitmaps are released first. On the first call
        ' Fondecran is still Nothing, so nothing is disposed.
        If Fondecran IsNot Nothing Then Fondecran.Dispose() : Fondoeil.Dispose() : pupille.Dispose()

        Fondecran = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("AmigaLook.cadranvertical.png"))




        Fondoeil = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("AmigaLook.fond.png"))

        pupille = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("AmigaLook.pupille.png"))


        XDyeux1 = 40
        YDyeux1 = 240
        XnDyeux1 = 40
        YnDyeux1 = 240
        largeur = 200
        Nlargeur = 100
        Clargeur = 30
        decalage = 210

        ' Portrait layout: eyes at (40,240) and (250,240).
        XDyeux2 = XDyeux1 + decalage
        YDyeux2 = YDyeux1
        XnDyeux2 = XnDyeux1 + decalage
        YnDyeux2 = YnDyeux1

    End Sub
    Private Sub InitHorizontal()
        If Fondecran IsNot Nothing Then Fondecran.Dispose() : Fondoeil.Dispose() : pupille.Dispose()

        Fondecran = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("AmigaLook.cadranhorizontal.png"))

        Fondoeil = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("AmigaLook.fond.png"))
        pupille = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("AmigaLook.pupille.png"))



        XDyeux1 = 180
        YDyeux1 = 60
        XnDyeux1 = 180
        YnDyeux1 = 60
        largeur = 200
        Nlargeur = 100
        Clargeur = 30
        decalage = 250

        ' Landscape layout: eyes at (180,60) and (430,60).
        XDyeux2 = XDyeux1 + decalage
        YDyeux2 = YDyeux1
        XnDyeux2 = XnDyeux1 + decalage
        YnDyeux2 = YnDyeux1

    End Sub

    Private Sub AmigaTilt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitialOrientation = SystemSettings.ScreenOrientation
        Wgraphics = Me.CreateGraphics

        ' Angle0 and Angle180 count as portrait, and any other angle as landscape.
        If (InitialOrientation = ScreenOrientation.Angle0 Or InitialOrientation = ScreenOrientation.Angle180) Then
            InitVertical()
        Else
            InitHorizontal()
        End If

        CapteurMouvement = GSensorFactory.CreateGSensor()
        If CapteurMouvement Is Nothing Then
            MsgBox("Impossible d'initialiser l'accélérométre", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Erreur Amigalook")
            ' The close is queued with BeginInvoke so it runs after Load returns. The timer stays
            ' disabled, so Tick never runs without a sensor.
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        Else
            TimerLux.Enabled = True
        End If


    End Sub

    Private Sub MenuQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuQuit.Click
        ' Puts back the orientation captured at load, since taps may have rotated the screen.
        SystemSettings.ScreenOrientation = InitialOrientation
        Me.Close()
    End Sub

    Private Sub Orientation_ValueChanged(ByVal sender As Object) Handles CapteurMouvement.OrientationChanged
        'Used with ORIENTATION sensor

    End Sub

    Private Sub AmigaLux_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Only Angle0 and Angle90 toggle; taps at other angles do nothing. The layout is loaded
        ' before rotating, so yeux2 picks up the matching positions.
        Select Case SystemSettings.ScreenOrientation
            Case ScreenOrientation.Angle0
                InitHorizontal()
                SystemSettings.ScreenOrientation = ScreenOrientation.Angle90
            Case ScreenOrientation.Angle90
                InitVertical()
                SystemSettings.ScreenOrientation = ScreenOrientation.Angle0
        End Select
    End Sub

    ''' <summary>
    ''' r is the gravity vector's length, so after dividing, A and T act as tilt fractions between
    ''' -1 and 1.
    ''' </summary>
    Private Sub yeux2(ByVal A As Double, ByVal T As Double, ByVal r As Double)
        A = A / r
        T = T / r


        Dim CentreA As Integer
        Dim CentreT As Integer


        'LES centre
        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then

            ' Dot offset inside the pupil is half the free space, (100-30)/2 = 35, shifted against
            ' the tilt. A = 1 gives 0, A = 0 gives 35, A = -1 gives 70, so the dot stays inside
            ' the pupil.
            CentreA = CInt((Nlargeur - Clargeur) / 2 - ((Nlargeur - Clargeur) / 2 * (A)))
            CentreT = CInt((Nlargeur - Clargeur) / 2 - ((Nlargeur - Clargeur) / 2 * (T)))


        Else
            ' In landscape the sensor axes are turned relative to the screen, so A drives the
            ' vertical offset and T the horizontal one with its sign reversed.
            CentreT = CInt((Nlargeur - Clargeur) / 2 - ((Nlargeur - Clargeur) / 2 * (A)))
            CentreA = CInt((Nlargeur - Clargeur) / 2 + ((Nlargeur - Clargeur) / 2 * (T)))

        End If

        ' Fresh copies are loaded each tick because drawing onto them alters them; all are
        ' disposed at the end.
        Dim OeilBK As New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("AmigaLook.pupille.png"))


        Dim GraphBK As Graphics = Graphics.FromImage(OeilBK)


        Dim pupille1 As New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("AmigaLook.centre.png"))



        Dim covercolor As Color = pupille1.GetPixel(0, 0)
        Transparency.SetColorKey(covercolor, covercolor)


        GraphBK.DrawImage(pupille1, New Rectangle(CentreA, CentreT, Clargeur, Clargeur), 0, 0, pupille1.Width, pupille1.Height, GraphicsUnit.Pixel, Transparency)

        'Fond de l'oeil
        Dim Oeil1 As New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("AmigaLook.fond.png"))

        GraphBK.Dispose()
        GraphBK = Graphics.FromImage(Oeil1)

        covercolor = Oeil1.GetPixel(0, 0)
        Transparency.SetColorKey(covercolor, covercolor)

        If SystemSettings.ScreenOrientation = ScreenOrientation.Angle0 Or SystemSettings.ScreenOrientation = ScreenOrientation.Angle180 Then

            ' Same formula one level up: the 100-pixel pupil moves inside the 200-pixel eye, with
            ' offsets from 0 to 100 and 50 at rest.
            CentreA = CInt((largeur - Nlargeur) / 2 - ((largeur - Nlargeur) / 2 * (A)))
            CentreT = CInt((largeur - Nlargeur) / 2 - ((largeur - Nlargeur) / 2 * (T)))


        Else
            CentreT = CInt((largeur - Nlargeur) / 2 - ((largeur - Nlargeur) / 2 * (A)))
            CentreA = CInt((largeur - Nlargeur) / 2 + ((largeur - Nlargeur) / 2 * (T)))

        End If


        ' The key is now the eye background's corner colour, which also applies when the finished
        ' eye is copied to the screen.
        GraphBK.DrawImage(OeilBK, New Rectangle(CentreA, CentreT, Nlargeur, Nlargeur), 0, 0, OeilBK.Width, OeilBK.Height, GraphicsUnit.Pixel, Transparency)

        ''Copy the eyes complet
        Wgraphics.DrawImage(Oeil1, New Rectangle(XDyeux1, YDyeux1, largeur, largeur), 0, 0, Oeil1.Width, Oeil1.Height, GraphicsUnit.Pixel, Transparency)

        ' Both eyes reuse the same image, so they always look the same way.
        Wgraphics.DrawImage(Oeil1, New Rectangle(XDyeux2, YDyeux2, largeur, largeur), 0, 0, Oeil1.Width, Oeil1.Height, GraphicsUnit.Pixel, Transparency)


        GraphBK.Dispose()
        OeilBK.Dispose()
        pupille1.Dispose()
        Oeil1.Dispose()


    End Sub


    Private Sub TimerLux_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerLux.Tick
        Dim Fx As Double
        Dim Fy As Double
        Dim Fz As Double
        Dim norme As Double


        Dim gravite As GVector = CapteurMouvement.GetGVector()

        Fz = gravite.Z
        Fx = gravite.X
        Fy = gravite.Y
        ' Normalising by this length makes the offset depend on the direction of gravity rather
        ' than on the sensor's scale.
        norme = Math.Sqrt((Math.Pow(Fx, 2)) + (Math.Pow(Fy, 2)) + (Math.Pow(Fz, 2)))

        yeux2(Fx, Fy, norme)


    End Sub

    Public Shared Sub Main()
        ' Runs the form's default instance as the main window.
        Application.Run(My.Forms.AmigaLook)
    End Sub
End Class
