' Stand-in for the module Support of Microsoft.VisualBasic.Compatibility.VB6, the VB6 compatibility
' library, which is not to be had here: Format with the VB6 rules, list items, twips and fonts.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ''' <summary>
        ''' VB6 Format: @ and ! patterns pad the text of expression (from the right, or from the left
        ''' after !); a number, or a string that reads as one, takes the numeric or named style;
        ''' anything else is returned as text.
        ''' </summary>
        Public Function Format(ByVal expression As Object, Optional ByVal style As String = "") As String
            If expression Is Nothing OrElse TypeOf expression Is DBNull Then Return ""
            If style.Length > 0 AndAlso style.Trim("@"c, "!"c).Length = 0 Then
                Dim text As String = CStr(expression)
                Dim width As Integer = style.Replace("!", "").Length
                Return If(style.StartsWith("!"), text.PadRight(width), text.PadLeft(width))
            End If
            If TypeOf expression Is String Then
                If Not Information.IsNumeric(expression) Then Return CStr(expression)
                expression = CDbl(expression)
            End If
            If style.Length = 0 Then Return CStr(expression)
            Return Strings.Format(expression, style)
        End Function

        Public Function GetItemString(ByVal list As ListControl, ByVal index As Integer) As String
            Dim items As IList = If(TypeOf list Is ComboBox, CType(CType(list, ComboBox).Items, IList), CType(list, ListBox).Items)
            Return list.GetItemText(items(index))
        End Function

        Private Const TwipsPerPixel As Double = 15

        Public Function TwipsToPixelsX(ByVal twips As Double) As Double
            Return twips / TwipsPerPixel
        End Function

        Public Function TwipsToPixelsY(ByVal twips As Double) As Double
            Return twips / TwipsPerPixel
        End Function

        Public Function PixelsToTwipsY(ByVal pixels As Double) As Double
            Return pixels * TwipsPerPixel
        End Function

        Public Function FontChangeSize(ByVal font As Font, ByVal size As Single) As Font
            Return New Font(font.FontFamily, size, font.Style, font.Unit)
        End Function

    End Module

End Namespace
