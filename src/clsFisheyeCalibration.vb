''' <summary>
''' Holds one calibration setting, radius180, which defaults to 1850.
''' </summary>
Public Class clsFisheyeCalibration
    Public radius180 As Single = 1850
End Class
