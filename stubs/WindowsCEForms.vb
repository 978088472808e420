' Stand-in for the phone's screen settings (the host), not the real library: the orientation is kept
' by name in the text file orientation.txt in the working directory, Angle0 when it is absent.
Namespace Microsoft.WindowsCE.Forms

    Public Enum ScreenOrientation
        Angle0
        Angle90
        Angle180
        Angle270
    End Enum

    Public Class SystemSettings
        Private Const Fichier As String = "orientation.txt"

        Public Shared Property ScreenOrientation As ScreenOrientation
            Get
                If Not File.Exists(Fichier) Then Return ScreenOrientation.Angle0
                Return CType([Enum].Parse(GetType(ScreenOrientation), File.ReadAllText(Fichier).Trim()), ScreenOrientation)
            End Get
            Set(ByVal value As ScreenOrientation)
                ' Like the phone's own setting, it outlives the program; a turning screen redraws.
                File.WriteAllText(Fichier, value.ToString())
                For Each f As Form In Application.OpenForms
                    f.Invalidate()
                Next
            End Set
        End Property
    End Class

End Namespace
