''' <summary>
''' Six integer-backed feedback kinds numbered 0 to 5, from Dialog through Speech.
''' </summary>
Public Enum LBFeedbackType As Integer
    Dialog = 0
    LEDFlash = 1
    ScreenFlash = 2
    SystemBeep = 3
    WaveFile = 4
    Speech = 5
End Enum
