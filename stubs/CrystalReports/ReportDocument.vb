' Stand-in for Crystal Reports' report engine (CrystalDecisions.CrystalReports.Engine), a renderer
' that can't be had here. It needs no report template: it keeps what the code hands it (the template
' name, the record selection formula, formula texts and a table of data) and exports that as a plain
' table.
Imports System.IO
Imports System.Text
Imports CrystalDecisions.Shared

Namespace Global.CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Public ReadOnly Property FileName As String = ""
        ''' <summary>
        ''' The real engine uses this formula to choose which records go into the report; here it is
        ''' only printed among the heading lines, and every row of the data table is shown and
        ''' exported.
        ''' </summary>
        Public Property RecordSelectionFormula As String = ""
        Public ReadOnly Property DataDefinition As New DataDefinition
        Public ReadOnly Property ExportOptions As New ExportOptions
        Friend Data As New DataTable

        ''' <summary>Lines of a printed page (the viewer's and the PDF's).</summary>
        Friend Const RowsPerPage As Integer = 20

        ''' <summary>
        ''' Only the name is kept; the real ReportDocument opens and reads the template file here
        ''' and throws when it cannot load it, so a wrong path fails at this call there but not in
        ''' this stub.
        ''' </summary>
        Public Sub Load(ByVal filename As String)
            _FileName = filename
        End Sub

        Public Sub SetDataSource(ByVal dataTable As DataTable)
            Data = dataTable
        End Sub

        Friend ReadOnly Property LastPageNumber As Integer
            Get
                Return Math.Max(1, (Data.Rows.Count + RowsPerPage - 1) \ RowsPerPage)
            End Get
        End Property

        ''' <summary>The report's heading lines: template, selection formula, formula texts.</summary>
        Friend Function Heading() As List(Of String)
            Dim lines As New List(Of String) From {"Report: " & FileName, "Selection: " & RecordSelectionFormula}
            For Each f As FormulaFieldDefinition In DataDefinition.FormulaFields
                lines.Add(f.Name & ": " & f.Text)
            Next
            Return lines
        End Function

        Friend Function Cells(ByVal row As DataRow) As List(Of String)
            Return row.ItemArray.Select(Function(v) Convert.ToString(v)).ToList()
        End Function

        Friend Function Columns() As List(Of String)
            Return Data.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToList()
        End Function

        ''' <summary>Writes the report to the disk file of the export options, as PDF, or as an HTML table for Excel and Word.</summary>
        Public Sub Export()
            Dim target As String = CType(ExportOptions.DestinationOptions, DiskFileDestinationOptions).DiskFileName
            If ExportOptions.ExportFormatType = ExportFormatType.PortableDocFormat Then
                File.WriteAllBytes(target, Pdf())
            Else
                Dim html As New StringBuilder("<html><body>")
                For Each line As String In Heading()
                    html.Append("<p>" & System.Web.HttpUtility.HtmlEncode(line) & "</p>")
                Next
                html.Append("<table border=""1""><tr>")
                For Each c As String In Columns()
                    html.Append("<th>" & System.Web.HttpUtility.HtmlEncode(c) & "</th>")
                Next
                html.Append("</tr>")
                For Each row As DataRow In Data.Rows
                    html.Append("<tr>")
                    For Each v As String In Cells(row)
                        html.Append("<td>" & System.Web.HttpUtility.HtmlEncode(v) & "</td>")
                    Next
                    html.Append("</tr>")
                Next
                html.Append("</table></body></html>")
                File.WriteAllText(target, html.ToString())
            End If
        End Sub

        ''' <summary>A plain PDF: the heading on each page, then the rows as tab-separated text lines.</summary>
        Private Function Pdf() As Byte()
            Dim pages As New List(Of List(Of String))
            For p As Integer = 0 To LastPageNumber - 1
                Dim lines As List(Of String) = Heading()
                lines.Add(String.Join(vbTab, Columns()))
                For i As Integer = p * RowsPerPage To Math.Min(Data.Rows.Count, (p + 1) * RowsPerPage) - 1
                    lines.Add(String.Join(vbTab, Cells(Data.Rows(i))))
                Next
                pages.Add(lines)
            Next
            Dim objects As New List(Of String) From {"<< /Type /Catalog /Pages 2 0 R >>", "", "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
            Dim kids As New List(Of String)
            For Each lines As List(Of String) In pages
                Dim content As New StringBuilder("BT /F1 9 Tf 11 TL 30 810 Td")
                For Each line As String In lines
                    content.Append(" (" & line.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)").Replace(vbTab, "   ") & ") '")
                Next
                content.Append(" ET")
                objects.Add("<< /Length " & Encoding.ASCII.GetByteCount(content.ToString()) & " >>" & vbLf & "stream" & vbLf & content.ToString() & vbLf & "endstream")
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " & objects.Count & " 0 R >>")
                kids.Add(objects.Count & " 0 R")
            Next
            objects(1) = "<< /Type /Pages /Kids [" & String.Join(" ", kids) & "] /Count " & kids.Count & " >>"
            Dim pdfText As New StringBuilder("%PDF-1.4" & vbLf)
            Dim offsets As New List(Of Integer)
            For i As Integer = 0 To objects.Count - 1
                offsets.Add(Encoding.ASCII.GetByteCount(pdfText.ToString()))
                pdfText.Append((i + 1) & " 0 obj" & vbLf & objects(i) & vbLf & "endobj" & vbLf)
            Next
            Dim xref As Integer = Encoding.ASCII.GetByteCount(pdfText.ToString())
            pdfText.Append("xref" & vbLf & "0 " & (objects.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each o As Integer In offsets
                pdfText.Append(o.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            pdfText.Append("trailer" & vbLf & "<< /Size " & (objects.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            Return Encoding.ASCII.GetBytes(pdfText.ToString())
        End Function
    End Class

    Public Class DataDefinition
        Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions
    End Class

    ''' <summary>The template's formula fields; with no template there are none.</summary>
    Public Class FormulaFieldDefinitions
        Implements IEnumerable
        Private ReadOnly fields As New List(Of FormulaFieldDefinition)

        Default Public ReadOnly Property Item(ByVal name As String) As FormulaFieldDefinition
            Get
                ' The list is never filled, so First throws InvalidOperationException for any
                ' name; setting a formula's Text by name fails here even where the real template
                ' defines that formula.
                Return fields.First(Function(f) f.Name = name)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return fields.GetEnumerator()
        End Function
    End Class

    Public Class FormulaFieldDefinition
        Public Property Name As String = ""
        Public Property Text As String = ""
    End Class

End Namespace
