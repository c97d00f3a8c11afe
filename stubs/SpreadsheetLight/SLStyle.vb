' Stand-in for the SpreadsheetLight library, written for Eclats on ClosedXML 0.105.1.
' It holds only the members that Eclats calls, with the behaviour its callers need.

Namespace Global.SpreadsheetLight

    ''' <summary>
    ''' A cell style held apart from any cell or workbook, so it can be kept, changed and applied
    ''' to cells of any document.
    ''' </summary>
    Public Class SLStyle

        ' A ClosedXML style not tied to a cell.
        Friend ReadOnly XStyle As IXLStyle

        ''' <summary>The default style.</summary>
        Public Sub New()
            XStyle = XLWorkbook.DefaultStyle
        End Sub

        ' A copy of another style.
        Friend Sub New(from As IXLStyle)
            Me.New()
            XStyle.Alignment = from.Alignment
            XStyle.Border = from.Border
            XStyle.Fill = from.Fill
            XStyle.Font = from.Font
            XStyle.NumberFormat = from.NumberFormat
            XStyle.Protection = from.Protection
            XStyle.IncludeQuotePrefix = from.IncludeQuotePrefix
        End Sub

        Public ReadOnly Property Fill As SLFill
            Get
                Return New SLFill(XStyle)
            End Get
        End Property

        Public ReadOnly Property Alignment As SLAlignment
            Get
                Return New SLAlignment(XStyle)
            End Get
        End Property

        ''' <summary>The number format, such as "### ##0.00" or "@".</summary>
        Public Property FormatCode As String
            Get
                Return XStyle.NumberFormat.Format
            End Get
            Set(value As String)
                XStyle.NumberFormat.Format = value
            End Set
        End Property

        ''' <summary>Left, Right or Center; any other value gives the general alignment.</summary>
        Public Sub SetHorizontalAlignment(value As DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues)
            Dim h = XLAlignmentHorizontalValues.General
            If value.Equals(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left) Then
                h = XLAlignmentHorizontalValues.Left
            ElseIf value.Equals(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right) Then
                h = XLAlignmentHorizontalValues.Right
            ElseIf value.Equals(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Center) Then
                h = XLAlignmentHorizontalValues.Center
            End If
            XStyle.Alignment.Horizontal = h
        End Sub

        Public Sub SetFont(fontName As String, fontSize As Double)
            XStyle.Font.FontName = fontName
            XStyle.Font.FontSize = fontSize
        End Sub

    End Class

    ''' <summary>The fill of an SLStyle.</summary>
    Public Class SLFill

        Private ReadOnly XStyle As IXLStyle

        Friend Sub New(style As IXLStyle)
            XStyle = style
        End Sub

        ''' <summary>
        ''' Always gives a solid fill of the foreground colour; the pattern and background colour
        ''' are not used.
        ''' </summary>
        Public Sub SetPattern(pattern As DocumentFormat.OpenXml.Spreadsheet.PatternValues, foregroundColor As Color, backgroundColor As Color)
            XStyle.Fill.PatternType = XLFillPatternValues.Solid
            ' For a solid fill ClosedXML writes its BackgroundColor as the fill colour.
            XStyle.Fill.BackgroundColor = XLColor.FromColor(foregroundColor)
        End Sub

        ''' <summary>
        ''' The fill colour, as a plain ARGB colour (never a named one, so it equals
        ''' Color.FromArgb with the same values). Color.Empty for a theme colour.
        ''' </summary>
        Public ReadOnly Property PatternForegroundColor As Color
            Get
                Dim c = XStyle.Fill.BackgroundColor
                If c.ColorType = XLColorType.Theme Then Return Color.Empty
                Return Color.FromArgb(c.Color.ToArgb())
            End Get
        End Property

    End Class

    ''' <summary>The alignment of an SLStyle.</summary>
    Public Class SLAlignment

        Private ReadOnly XStyle As IXLStyle

        Friend Sub New(style As IXLStyle)
            XStyle = style
        End Sub

        Public Property WrapText As Boolean
            Get
                Return XStyle.Alignment.WrapText
            End Get
            Set(value As Boolean)
                XStyle.Alignment.WrapText = value
            End Set
        End Property

    End Class

End Namespace
