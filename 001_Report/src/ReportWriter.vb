Imports System.IO

''' <summary>
''' Writes the report's HTML file, one element a call. Texts are written as they are, so they may
''' hold HTML such as &amp;nbsp;. HtmlEnd closes the file.
''' </summary>
Friend Class ReportWriter
    ''' <summary>
    ''' The writer is opened in the constructor and closed only by HtmlEnd. Every ReportWriter must
    ''' therefore finish with HtmlEnd, or buffered text may never reach the file.
    ''' </summary>
    Private ReadOnly m_writer As StreamWriter

    Public Sub New(fileName As String)
        ' False overwrites any existing file. UTF-8 matches the meta charset that RenderHeader
        ' writes.
        m_writer = New StreamWriter(fileName, False, Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Nothing enforces the order of calls; each call writes its element straight away. A
    ''' well-formed page needs HtmlBegin, RenderHeader, BodyBegin, the content, BodyEnd and then
    ''' HtmlEnd.
    ''' </summary>
    Public Sub HtmlBegin()
        m_writer.WriteLine("<!DOCTYPE html>")
        m_writer.WriteLine("<html>")
    End Sub

    Public Sub HtmlEnd()
        m_writer.WriteLine("</html>")
        m_writer.Close()
    End Sub

    Public Sub RenderHeader(title As String)
        m_writer.WriteLine("<head><meta charset=""utf-8""><title>" & title & "</title></head>")
    End Sub

    Public Sub BodyBegin()
        m_writer.WriteLine("<body>")
    End Sub

    Public Sub BodyEnd()
        m_writer.WriteLine("</body>")
    End Sub

    Public Sub RenderH(text As String, nLevel As Integer, align As String)
        ' The level and alignment are inserted as given. For example, RenderH("Trasa", 2,
        ' "center") writes <h2 align="center">Trasa</h2>.
        m_writer.WriteLine("<h" & nLevel & " align=""" & align & """>" & text & "</h" & nLevel & ">")
    End Sub

    Public Sub RenderLine(text As String, bBold As Boolean)
        If bBold Then text = "<b>" & text & "</b>"
        ' Every line ends with <br>, so consecutive RenderLine calls show as separate lines.
        m_writer.WriteLine(text & "<br>")
    End Sub

    Public Sub RenderUserSetting()
        RenderLine("Uživatel: " & Environment.UserName & ", počítač: " & Environment.MachineName, False)
    End Sub

    Public Sub RenderDateInfo()
        ' The "g" format gives the short date and time in the current culture.
        RenderLine("Vytvořeno: " & DateTime.Now.ToString("g"), False)
    End Sub

    Public Sub RenderHr()
        m_writer.WriteLine("<hr>")
    End Sub

    Public Sub RenderBr()
        m_writer.WriteLine("<br>")
    End Sub

    Public Sub TableBegin(border As String, width As String)
        m_writer.WriteLine("<table border=""" & border & """ width=""" & width & """>")
    End Sub

    Public Sub TableEnd()
        m_writer.WriteLine("</table>")
    End Sub

    Public Sub TrBegin()
        m_writer.WriteLine("<tr>")
    End Sub

    Public Sub TrEnd()
        m_writer.WriteLine("</tr>")
    End Sub

    ''' <summary>A cell with its text and alignment; each further attribute is written when it is given.</summary>
    Public Sub RenderTd(text As String, bBold As Boolean, align As String, width As String, colSpan As String,
                        rowSpan As String, vAlign As String, bgColor As String)
        ' Names and values are paired by index, so any new attribute must be added to both arrays
        ' at the same position. Only Nothing drops an attribute; an empty string still writes it,
        ' as in width="".
        Dim names As String() = {"align", "width", "colspan", "rowspan", "valign", "bgcolor"}
        Dim values As String() = {align, width, colSpan, rowSpan, vAlign, bgColor}
        Dim attributes As String = ""
        For i As Integer = 0 To names.Length - 1
            ' For example, RenderTd("5", True, "right", Nothing, "2", Nothing, Nothing, Nothing)
            ' writes <td align="right" colspan="2"><b>5</b></td>.
            If values(i) IsNot Nothing Then attributes &= " " & names(i) & "=""" & values(i) & """"
        Next
        If bBold Then text = "<b>" & text & "</b>"
        m_writer.WriteLine("<td" & attributes & ">" & text & "</td>")
    End Sub

End Class
