Namespace Microsoft.VisualBasic.Compatibility
    ' Stand-in for the twips/pixels helpers of Microsoft.VisualBasic.Compatibility.dll, which Mono
    ' does not ship: twips per pixel follow the screen's resolution (1440 twips an inch).
    Friend Module VB6
        Private ReadOnly TwipsPerPixelX As Single = 1440.0F / Drawing.Graphics.FromHwnd(IntPtr.Zero).DpiX
        Private ReadOnly TwipsPerPixelY As Single = 1440.0F / Drawing.Graphics.FromHwnd(IntPtr.Zero).DpiY

        Public Function PixelsToTwipsX(ByVal x As Double) As Double
            Return x * TwipsPerPixelX
        End Function
        Public Function PixelsToTwipsY(ByVal y As Double) As Double
            Return y * TwipsPerPixelY
        End Function
        Public Function TwipsToPixelsX(ByVal x As Double) As Double
            Return x / TwipsPerPixelX
        End Function
        Public Function TwipsToPixelsY(ByVal y As Double) As Double
            Return y / TwipsPerPixelY
        End Function
    End Module
End Namespace
