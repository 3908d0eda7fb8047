' Stand-in for Crystal Reports' web viewer control (CrystalDecisions.Web), a renderer that can't be
' had here: shows the report source's heading lines and one page of its data as a plain table, and
' keeps the page number across post-backs.
Imports System.Web.UI
Imports CrystalDecisions.CrystalReports.Engine

Namespace Global.CrystalDecisions.Web

    Public Class CrystalReportViewer
        Inherits System.Web.UI.WebControls.WebControl

        Public Property ReportSource As Object

        Public ReadOnly Property ViewInfo As ViewInfo
            Get
                Dim last As Integer = 1
                If TypeOf ReportSource Is ReportDocument Then last = CType(ReportSource, ReportDocument).LastPageNumber
                Return New ViewInfo With {.PageNumber = Math.Min(PageNumber, last), .LastPageNumber = last}
            End Get
        End Property

        Private Property PageNumber As Integer
            Get
                Return If(CType(ViewState("PageNumber"), Integer?), 1)
            End Get
            Set(ByVal value As Integer)
                ViewState("PageNumber") = Math.Max(1, value)
            End Set
        End Property

        Public Sub ShowFirstPage()
            PageNumber = 1
        End Sub

        Public Sub ShowLastPage()
            PageNumber = ViewInfo.LastPageNumber
        End Sub

        Public Sub ShowNextPage()
            PageNumber = Math.Min(ViewInfo.PageNumber + 1, ViewInfo.LastPageNumber)
        End Sub

        Public Sub ShowPreviousPage()
            PageNumber = ViewInfo.PageNumber - 1
        End Sub

        ''' <summary>
        ''' Unlike the Crystal Reports viewer, which draws the template's designed layout with its
        ''' own toolbar for paging, printing and export, this writes only headings and a bordered
        ''' table, so pages change only through the Show...Page calls.
        ''' </summary>
        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            Dim report As ReportDocument = TryCast(ReportSource, ReportDocument)
            If report Is Nothing Then Return
            For Each line As String In report.Heading()
                writer.Write("<div class=""crHeading"">" & System.Web.HttpUtility.HtmlEncode(line) & "</div>")
            Next
            writer.Write("<div class=""crPage"">Page " & ViewInfo.PageNumber & " of " & ViewInfo.LastPageNumber & "</div>")
            writer.Write("<table class=""crData"" border=""1""><tr>")
            For Each c As String In report.Columns()
                writer.Write("<th>" & System.Web.HttpUtility.HtmlEncode(c) & "</th>")
            Next
            writer.Write("</tr>")
            Dim first As Integer = (ViewInfo.PageNumber - 1) * ReportDocument.RowsPerPage
            For i As Integer = first To Math.Min(report.Data.Rows.Count, first + ReportDocument.RowsPerPage) - 1
                writer.Write("<tr>")
                For Each v As String In report.Cells(report.Data.Rows(i))
                    writer.Write("<td>" & System.Web.HttpUtility.HtmlEncode(v) & "</td>")
                Next
                writer.Write("</tr>")
            Next
            writer.Write("</table>")
        End Sub
    End Class

    Public Class ViewInfo
        Public Property PageNumber As Integer
        Public Property LastPageNumber As Integer
    End Class

End Namespace
