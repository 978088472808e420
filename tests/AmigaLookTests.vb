' The form's jobs, run as Main runs the form: the stand-ins in stubs/ read the tilt from gsensor.txt
' and the orientation from orientation.txt; what the form drew is read back from the screen.
Public Class AmigaLookTests
    Implements IDisposable

    ''' <summary>
    ''' Background colours for portrait and landscape, kept as ARGB integers so they compare
    ''' directly with GetPixel(...).ToArgb(); every test samples pixel (5, 5) for them.
    ''' </summary>
    Private Shared ReadOnly Vertical As Integer = Color.FromArgb(&H80, &H30, &H20).ToArgb()
    Private Shared ReadOnly Horizontal As Integer = Color.FromArgb(&H20, &H60, &H40).ToArgb()

    ''' <summary>
    ''' Every form opened by Ouvrir, so that Dispose can close it and stop its timer after each
    ''' test.
    ''' </summary>
    Private ReadOnly Ouvertes As New List(Of Form)

    Private Function Ouvrir(ByVal orientation As String, ByVal vecteur As String) As Form
        File.WriteAllText("orientation.txt", orientation)
        If vecteur Is Nothing Then File.Delete("gsensor.txt") Else File.WriteAllText("gsensor.txt", vecteur)
        Dim f As New Global.AmigaLook.AmigaLook()
        Ouvertes.Add(f)
        f.Show()
        Pomper()
        Return f
    End Function

    ' Runs Load, the paints and a few ticks of the timer.
    Private Shared Sub Pomper()
        ' Twenty rounds of 25 ms give about half a second of message processing.
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(25)
        Next
    End Sub

    ' The designer gives the form's timer no container, so it outlives the form: it is stopped here so
    ' that it does not tick into the next test.
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Ouvertes
            f.Close()
            ' The timer is fetched by reflection through the non-public instance property
            ' TimerLux; if the form has no such property, GetProperty returns Nothing and this
            ' line throws.
            CType(f.GetType().GetProperty("TimerLux", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f, Nothing), Timer).Stop()
        Next
    End Sub

    Private Shared Function Ecran(ByVal f As Form) As Bitmap
        ' The capture starts at the top-left of the form's client area on the screen, so the form
        ' must be shown and uncovered, and all pixel coordinates in the tests are relative to that
        ' corner.
        Dim b As New Bitmap(640, 640)
        Using g As Graphics = Graphics.FromImage(b)
            g.CopyFromScreen(f.PointToScreen(Point.Empty), Point.Empty, b.Size)
        End Using
        Return b
    End Function

    Private Shared Sub Taper(ByVal f As Form)
        ' Calls the protected OnMouseDown with a left click at (10, 10), raising MouseDown as a
        ' tap would, without real input.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0)})
        Pomper()
    End Sub

    ' The eye's top-left is at (x, y); the pupil's middle is black, the small centre's middle white.
    Private Shared Sub VerifierOeil(ByVal b As Bitmap, ByVal x As Integer, ByVal y As Integer, ByVal pupille As Point, ByVal centre As Point)
        Assert.Equal(Color.Black.ToArgb(), b.GetPixel(x + pupille.X + 50, y + pupille.Y + 50).ToArgb())
        Assert.Equal(Color.White.ToArgb(), b.GetPixel(x + pupille.X + centre.X + 15, y + pupille.Y + centre.Y + 15).ToArgb())
    End Sub

    <Fact>
    Public Sub StartInLandscapeDrawsTheLandscapeDialAndEyesFollowingTheTilt()
        Dim f As Form = Ouvrir("Angle90", "3 4 0")
        Using b As Bitmap = Ecran(f)
            Assert.Equal(Horizontal, b.GetPixel(5, 5).ToArgb())
            ' For the left eye, the black pixel is at (180+90+50, 60+20+50) = (320, 130), and the
            ' white one is at (180+90+63+15, 60+20+14+15) = (348, 109).
            VerifierOeil(b, 180, 60, New Point(90, 20), New Point(63, 14))
            VerifierOeil(b, 430, 60, New Point(90, 20), New Point(63, 14))
        End Using
    End Sub

    <Fact>
    Public Sub InPortraitThePupilsFollowTheTilt()
        Dim f As Form = Ouvrir("Angle0", "3 4 0")
        Using b As Bitmap = Ecran(f)
            Assert.Equal(Vertical, b.GetPixel(5, 5).ToArgb())
            VerifierOeil(b, 40, 240, New Point(20, 10), New Point(14, 7))
            VerifierOeil(b, 250, 240, New Point(20, 10), New Point(14, 7))
        End Using
    End Sub

    <Fact>
    Public Sub TapTurnsTheScreenBetweenAngle0AndAngle90Only()
        Dim f As Form = Ouvrir("Angle0", "0 0 -1")
        Taper(f)
        Assert.Equal(ScreenOrientation.Angle90, SystemSettings.ScreenOrientation)
        Using b As Bitmap = Ecran(f)
            Assert.Equal(Horizontal, b.GetPixel(5, 5).ToArgb())
        End Using
        Taper(f)
        Assert.Equal(ScreenOrientation.Angle0, SystemSettings.ScreenOrientation)
        Using b As Bitmap = Ecran(f)
            Assert.Equal(Vertical, b.GetPixel(5, 5).ToArgb())
        End Using

        ' The tap toggles only between Angle0 and Angle90, so from Angle180 the orientation is
        ' expected to stay, drawn with the portrait colour.
        f = Ouvrir("Angle180", "0 0 -1")
        Taper(f)
        Assert.Equal(ScreenOrientation.Angle180, SystemSettings.ScreenOrientation)
        Using b As Bitmap = Ecran(f)
            Assert.Equal(Vertical, b.GetPixel(5, 5).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub QuitPutsTheScreenBackAndCloses()
        Dim f As Form = Ouvrir("Angle0", "0 0 -1")
        Taper(f)
        ' The first menu item quits; the earlier tap had turned the screen to Angle90, so Angle0
        ' is expected back.
        f.Menu.MenuItems(0).PerformClick()
        Assert.Equal(ScreenOrientation.Angle0, SystemSettings.ScreenOrientation)
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub WithoutSensorShowsTheMessageThenCloses()
        Dim titre As String = Nothing
        ' The message shown without a sensor would block Ouvrir, so this timer, started
        ' beforehand, looks every 200 ms for any open form that is not the AmigaLook, keeps its
        ' title and closes it.
        Dim fermeBoite As New Timer With {.Interval = 200}
        AddHandler fermeBoite.Tick,
            Sub()
                Dim boite As Form = Nothing
                For Each o As Form In Application.OpenForms
                    If Not TypeOf o Is Global.AmigaLook.AmigaLook Then boite = o
                Next
                If boite IsNot Nothing Then titre = boite.Text : boite.Close()
            End Sub
        fermeBoite.Start()
        Dim f As Form = Ouvrir("Angle0", Nothing)
        fermeBoite.Stop()
        Assert.Equal("Erreur Amigalook", titre)
        Assert.True(f.IsDisposed)
    End Sub

End Class
