''' <summary>
''' The VB6 compatibility helper that the grid code calls. Mono has no
''' Microsoft.VisualBasic.Compatibility, so it is kept here, at the grid's 15 twips a pixel.
''' </summary>
Friend Module Support
    Friend Function PixelsToTwipsX(ByVal x As Double) As Double
        Return x * 15
    End Function
End Module
