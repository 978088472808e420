' Stand-in for the phone's accelerometer (a device), not the real library: the sensor reads its
' vector from the text file gsensor.txt in the working directory, three numbers "X Y Z".
Namespace Sensors

    Public Structure GVector
        Public X As Double
        Public Y As Double
        Public Z As Double
    End Structure

    Public Interface IGSensor
        Event OrientationChanged(ByVal sender As Object)
        Function GetGVector() As GVector
    End Interface

    Public Class GSensorFactory
        Private Const Fichier As String = "gsensor.txt"

        ' Nothing when there is no gsensor.txt: a phone without an accelerometer.
        Public Shared Function CreateGSensor() As IGSensor
            If Not File.Exists(Fichier) Then Return Nothing
            Return New FileGSensor()
        End Function

        Private Class FileGSensor
            Implements IGSensor

            ' Declared for the form's handler; this stand-in never raises it.
            Public Event OrientationChanged(ByVal sender As Object) Implements IGSensor.OrientationChanged

            ' Read afresh on every call, so the tilt can be changed while the program runs.
            Public Function GetGVector() As GVector Implements IGSensor.GetGVector
                Dim n As String() = File.ReadAllText(Fichier).Split(CType(Nothing, Char()), StringSplitOptions.RemoveEmptyEntries)
                Dim v As GVector
                v.X = Double.Parse(n(0), CultureInfo.InvariantCulture)
                v.Y = Double.Parse(n(1), CultureInfo.InvariantCulture)
                v.Z = Double.Parse(n(2), CultureInfo.InvariantCulture)
                Return v
            End Function
        End Class
    End Class

End Namespace
