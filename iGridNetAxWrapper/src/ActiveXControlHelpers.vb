''' <summary>
''' Converts between OLE colour integers, as COM hosts pass them, and Colors. A system colour
''' travels as &amp;H80000000 plus its Windows colour index, any other as &amp;H00BBGGRR.
''' </summary>
Friend Module ActiveXControlHelpers
    ' The system colours by Windows colour index; 25 has none.
    Private ReadOnly aSystemColors As KnownColor() = {
        KnownColor.ScrollBar, KnownColor.Desktop, KnownColor.ActiveCaption, KnownColor.InactiveCaption,
        KnownColor.Menu, KnownColor.Window, KnownColor.WindowFrame, KnownColor.MenuText,
        KnownColor.WindowText, KnownColor.ActiveCaptionText, KnownColor.ActiveBorder, KnownColor.InactiveBorder,
        KnownColor.AppWorkspace, KnownColor.Highlight, KnownColor.HighlightText, KnownColor.Control,
        KnownColor.ControlDark, KnownColor.GrayText, KnownColor.ControlText, KnownColor.InactiveCaptionText,
        KnownColor.ControlLightLight, KnownColor.ControlDarkDark, KnownColor.ControlLight, KnownColor.InfoText,
        KnownColor.Info, 0, KnownColor.HotTrack, KnownColor.GradientActiveCaption,
        KnownColor.GradientInactiveCaption, KnownColor.MenuHighlight, KnownColor.MenuBar}

    Public Function GetOleColorFromColor(ByVal oColor As Color) As Integer
        Dim lIndex As Integer = If(oColor.IsSystemColor, Array.IndexOf(aSystemColors, oColor.ToKnownColor()), -1)
        If (lIndex >= 0) Then Return &H80000000 Or lIndex
        Return ColorTranslator.ToOle(Color.FromArgb(oColor.ToArgb()))
    End Function

    Public Function GetColorFromOleColor(ByVal lOleColor As Integer) As Color
        If (lOleColor < 0) Then Return Color.FromKnownColor(aSystemColors(lOleColor And &HFF))
        Return ColorTranslator.FromOle(lOleColor)
    End Function
End Module
