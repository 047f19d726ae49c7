''' <summary>
''' Builds a web page from a drawing file on each load: it opens the drawing in the application
''' root, exports it to XML, closes it, then reads block and attribute rows for the model layout
''' into an array. That array is rendered as an HTML table and the hand-built page is written
''' straight to the response.
''' </summary>
Public Class _Default
    Inherits System.Web.UI.Page

    Private miner As New GardeVel.DWGminer
    Private path As String = HttpRuntime.AppDomainAppPath

    Private Sub Page_CommitTransaction(ByVal sender As Object, e As System.EventArgs) Handles Me.CommitTransaction
        MsgBox("Commit")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim data As Object = Nothing
        Dim r As Integer
        Dim res As String

        ' CreateXML reads the drawing opened here, so it must run between OpenDrawing and
        ' CloseDrawing.
        res = miner.OpenDrawing(path + "attext.dwg", "")
        res = miner.CreateXML(path + "attext.xml", 1, 0, 0, 0, 0, 0, 0, 0)
        res = miner.CloseDrawing
        ' This reads the XML file rather than the drawing, so it still works after the close; it
        ' fills data by reference with rows whose LAYOUT is model.
        res = miner.XMLfileToArray(path + "attext.xml", GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes, data, True, "LAYOUT = 'model'", Nothing, GardeVel.DWGminer.DrawingFieldType.dwgDrawingFullName)

        Dim html As String = "<HTML>" & vbCrLf & "<HEAD><CENTER><STRONG>DWG Data Miner .NET Demo - go to http://www.vendor.example to order</STRONG></CENTER>"
        html &= "<TITLE>DWG Data Miner .NET Demo - go to http://www.vendor.example to order</TITLE><BR></HEAD>" & vbCrLf
        html &= "<BODY BACKGROUND='image.jpg'>" & vbCrLf
        html &= "<FORM ID='form1' runat='server'>" & vbCrLf
        Dim table As String = ""
        r = miner.ArrayToHTMLTable(data, table, GardeVel.DWGminer.TableAlignType.dwgCenter, "", "#FFD700", 1, "black", 2, 2, 100, GardeVel.DWGminer.TableAlignType.dwgLeft, False, True, False, 18, False)
        ' A return value of 1 means the table was built; any other value shows the error text
        ' instead.
        If r = 1 Then
            html &= table
        Else
            html &= "Error creating table"
        End If
        html &= "</FORM>" & vbCrLf
        html &= "</BODY>" & vbCrLf & "</HTML>"
        Response.Write(html)
        ' Ending the response here stops the page's own markup from being rendered after this
        ' HTML.
        Response.End()
    End Sub

End Class
