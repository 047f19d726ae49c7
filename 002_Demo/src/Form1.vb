' A Windows Forms demo that reads and edits drawing files through one shared DWGminer instance,
' with every file taken from the process's working directory. Most handlers run the same cycle:
' OpenDrawing, extract with CreateXML or CreateBlockAttributeArray, CloseDrawing, turn the data
' into an array, DataSet or list, then send it to an exporter (Excel workbook, HTML, CSV,
' ListView, DataGrid) or edit the drawing and call SaveDrawing. The form holds three pieces of
' state used by all handlers: the DWGminer in o, the path prefix, and the Excel version found at
' load. Button6 must run before Button7, because it stores the grid row count that Button7 loops
' over. The edit handlers reopen the drawing after each save and rebuild the XML, so the message
' boxes show what was written to disk.
Option Explicit On 

Imports System.IO
Imports GardeVel

Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' The single DWGminer every handler calls. It is created in Form1_Load and dropped in
    ''' Form1_Disposed, so the handlers rely on Load having run first.
    ''' </summary>
    Dim o As DWGminer
    ''' <summary>
    ''' Working directory with a trailing backslash. Every input and output name is appended to it,
    ''' so attext.dwg must sit in the directory the process started in.
    ''' </summary>
    Dim path As String = Environment.CurrentDirectory & "\"
    ''' <summary>
    ''' Excel major version found at load, or -1 when the COM object could not be created. Values
    ''' above 11 switch outputs to the .xlsx extension: version 16 gives attext.xlsx, version 11
    ''' keeps attext.xls.
    ''' </summary>
    Dim xlver As Integer

    ''' <summary>
    ''' Reads block attributes straight from the open drawing into a 2-D array, with the drawing's
    ''' full name as a field. It closes the drawing, writes the array to a workbook and opens that
    ''' workbook with its associated application.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If xlver = -1 Then
            MsgBox("Excel must be installed to perform this operation", MsgBoxStyle.Exclamation)
        End If

        Dim v As Object
        Dim res As Integer

        Dim ret As String = o.OpenDrawing(path & "attext.dwg")

        ' The blank positional arguments keep the method's defaults. The final True is the same
        ' slot Button14 fills from its "Include field headings?" answer.
        res = o.CreateBlockAttributeArray(v, , , , , DWGminer.DrawingFieldType.dwgDrawingFullName, True)

        ' disconnect from drawing file to avoid locking
        ret = o.CloseDrawing()

        ' v stays Nothing when no attribute data was returned, and then nothing is exported.
        If v Is Nothing Then
            MsgBox("empty")
        Else
            Dim xlfile As String = path & "attext.xls"
            If xlver > 11 Then xlfile &= "x"

            ' Deleting old output first means the File.Exists check after the export reflects only
            ' this run.
            If File.Exists(xlfile) Then Kill(xlfile)

            ' Writes the array starting at row 1, column 1 into the file named by the sixth
            ' argument, on a sheet titled "Block Attribute Values".
            res = o.ArrayToExcel(CType(v, System.Array), 1, 1, "", False, xlfile, 1, "", "", True, False, True, True, False, False, "Block Attribute Values", True)

            ' Forcing a collection and waiting for finalizers lets any COM wrappers left by the
            ' export be released before the file is checked and launched.
            GC.Collect()
            GC.WaitForPendingFinalizers()

            ' Process.Start on a document path opens it in whatever application the shell
            ' associates with its extension.
            If File.Exists(xlfile) Then
                Process.Start(xlfile)
            Else
                MsgBox("File not found: " & xlfile)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Creates the shared DWGminer and defines the three ListView columns that Button5 fills. It
    ''' then probes for Excel to set xlver.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        o = New DWGminer

        ' setup list view
        ListView1.Columns.Add("Drawing", 300, HorizontalAlignment.Left)
        ListView1.Columns.Add("Name", 100, HorizontalAlignment.Left)
        ListView1.Columns.Add("Display", 50, HorizontalAlignment.Left)

        ' check excel version
        Try
            ' This local o shadows the form's DWGminer field, but only inside the Try block; the
            ' field is untouched.
            Dim o As Object = CreateObject("Excel.Application")
            ' Late-bound call on Object; the returned version value is converted to Integer on
            ' assignment.
            xlver = o.version()
            ' Closes the Excel instance started just for the probe; the collection below then
            ' releases its COM reference.
            o.quit()
            o = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        Catch ex As Exception
            ' -1 is the marker the Excel export handlers test before warning the user.
            xlver = -1
            MsgBox(ex.ToString)
        End Try

    End Sub

    Private Sub Form1_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed

        o = Nothing

    End Sub

    ''' <summary>
    ''' Same Excel export as Button1, but the data passes through an intermediate XML file. That
    ''' file can be read after the drawing is closed and filtered by an expression.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If xlver = -1 Then
            MsgBox("Excel must be installed to perform this operation", MsgBoxStyle.Exclamation)
        End If


        Dim v As Object
        Dim res As Integer

        Dim ret As String = o.OpenDrawing(path & "attext.dwg")

        ' Writes the drawing's data to attext.xml while the drawing is open; everything after
        ' CloseDrawing works only from this file.
        ret = o.CreateXML(path & "attext.xml")

        ' disconnect from drawing file to avoid locking
        ret = o.CloseDrawing()

        ' Reads the BlocksAndAttributes chapter into v. The filter string keeps only rows whose
        ' LAYOUT is 'model' and LAYERNAME is 'xt'.
        res = o.XMLfileToArray( _
            path & "attext.xml", _
              DWGminer.ChapterType.dwgBlocksAndAttributes, _
              v, True, "LAYOUT = 'model' AND LAYERNAME = 'xt'", Nothing, _
              DWGminer.DrawingFieldType.dwgDrawingFullName)


        ' Output goes to block.xls, or block.xlsx when Excel is newer than 11, so it does not
        ' clash with Button1's attext workbook.
        Dim xlfile As String = path & "block.xls"
        If xlver > 11 Then xlfile &= "x"
        If File.Exists(xlfile) Then Kill(xlfile)

        res = o.ArrayToExcel(CType(v, System.Array), 1, 1, "", False, xlfile, 1, "", "", True, False, True, True, False, False, "Block Attribute Values", True)

        GC.Collect()
        GC.WaitForPendingFinalizers()

        If File.Exists(xlfile) Then
            Process.Start(xlfile)
        Else
            MsgBox("File not found: " & xlfile)
        End If


    End Sub

    ''' <summary>
    ''' Exports model-space block attributes to an HTML table in attext.htm. The table carries
    ''' "ATTEXT.DWG" as its title strings and image.jpg from the working directory, then opens in
    ''' the default handler.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Dim v As Object
        Dim res As Integer

        Dim ret As String = o.OpenDrawing(path & "attext.dwg")

        ret = o.CreateXML(path & "attext.xml")

        ' disconnect from drawing file to avoid locking
        ret = o.CloseDrawing()

        ' Same chapter and field type as Button2, but with the layer condition dropped, so all
        ' model-layout rows are kept.
        res = o.XMLfileToArray( _
            path & "attext.xml", _
              DWGminer.ChapterType.dwgBlocksAndAttributes, _
              v, True, "LAYOUT = 'model'", Nothing, _
              DWGminer.DrawingFieldType.dwgDrawingFullName)

        If File.Exists(path & "attext.htm") Then Kill(path & "attext.htm")

        res = o.ArrayToHTMLFile(CType(v, System.Array), _
                path & "attext.htm", "ATTEXT.DWG", "ATTEXT.DWG", _
                path & "image.jpg", "", DWGminer.TableAlignType.dwgLeft, "", "#FFD700", _
                1, "black", 2, 2, 10, DWGminer.TableAlignType.dwgCenter, False, True, False, 18, False)

        If File.Exists(path & "attext.htm") Then
            Process.Start(path & "attext.htm")
        Else
            MsgBox("File not found: " & path & "attext.htm")
        End If


    End Sub

    ''' <summary>
    ''' Exports model-space block attributes to attext.csv, using a comma as the field delimiter,
    ''' then opens the file.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim v As Object
        Dim res As Integer

        Dim ret As String = o.OpenDrawing(path & "attext.dwg")

        ret = o.CreateXML(path & "attext.xml")

        ' disconnect from drawing file to avoid locking
        ret = o.CloseDrawing()

        res = o.XMLfileToArray( _
            path & "attext.xml", _
              DWGminer.ChapterType.dwgBlocksAndAttributes, _
              v, True, "LAYOUT = 'model'", Nothing, _
              DWGminer.DrawingFieldType.dwgDrawingFullName)

        If File.Exists(path & "attext.csv") Then Kill(path & "attext.csv")

        res = o.ArrayToTextFile(CType(v, System.Array), path & "attext.csv", ",", True, False)

        If File.Exists(path & "attext.csv") Then
            Process.Start(path & "attext.csv")
        Else
            MsgBox("File not found: " & path & "attext.csv")
        End If

    End Sub

    ''' <summary>
    ''' Fills ListView1 with the layers whose names start with x. Clearing first keeps repeated
    ''' clicks from stacking duplicate rows.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        ListView1.Items.Clear()

        Dim v As Object
        Dim res As Integer

        Dim ret As String = o.OpenDrawing(path & "attext.dwg")

        ' Only the fourth flag is set. This is the same pattern used wherever the Layers chapter
        ' is read afterwards.
        ret = o.CreateXML(path & "attext.xml", 0, 0, 0, 1, 0, 0, 0, 0)

        ' disconnect from drawing file to avoid locking
        ret = o.CloseDrawing()

        ' Reads the Layers chapter rather than BlocksAndAttributes. The fourth argument is False
        ' here, where the other XMLfileToArray calls pass True.
        res = o.XMLfileToArray( _
              path & "attext.xml", _
              DWGminer.ChapterType.dwgLayers, _
              v, False, "NAME LIKE 'x%'", Nothing, _
              DWGminer.DrawingFieldType.dwgDrawingFullName)

        res = o.ArrayToListView(v, ListView1, Nothing)

    End Sub

    ''' <summary>
    ''' Builds a flattened XML of block attributes and binds it to DataGrid1 for editing. It records
    ''' the grid size that Button7 uses to write the edits back.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        Dim ret As String = o.OpenDrawing(path & "attext.dwg")

        ret = o.CreateXML(path & "attext.xml")

        ' disconnect from drawing file to avoid locking
        ret = o.CloseDrawing()

        ' flat.xml is rebuilt from the BlocksAndAttributes chapter on each click and is the file the grid
        ' reads.
        Dim res As Integer = o.FlattenXMLfile(path & "attext.xml", path & "flat.xml", DWGminer.ChapterType.dwgBlocksAndAttributes, DWGminer.DrawingFieldType.dwgDrawingFullName)

        ' Loads flat.xml into DataGrid1, keeping only rows whose LayerName starts with x; the
        ' second string names the Layout and AttributeTag columns. The DataSet comes back as
        ' Nothing when the file cannot be loaded.
        Dim ds As DataSet = o.XMLFileToDataGrid( _
                path & "flat.xml", DataGrid1, "LayerName LIKE 'x%'", "Layout,AttributeTag")

        If ds Is Nothing Then
            MsgBox("Unable to open")
            Exit Sub
        End If

        ' The row and column counts of the first table are stored in form fields. Button7 loops
        ' over drows, so it writes nothing until this handler has run.
        Dim tbl As DataTable = ds.Tables(0)
        dcols = tbl.Columns.Count()
        drows = tbl.Rows.Count()
        MsgBox("Make some changes in column 'AttributeValue' then click button 'Update Block Attribute Values'")

    End Sub

    ''' <summary>
    ''' Set only by Button6. drows stays 0 until then, so an earlier Button7 click saves the drawing
    ''' without updating anything.
    ''' </summary>
    Dim dcols As Integer, drows As Integer
    ''' <summary>
    ''' Writes each grid row's edited value back to the drawing by attribute handle, then saves and
    ''' closes the drawing.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        Dim ret As String = o.OpenDrawing(path & "attext.dwg")

        Dim i As Integer

        For i = 0 To drows - 1
            ' The new value comes from column 17 and the target handle from column 14 of the
            ' flattened table. For row 0 the call is UpdateBlockAttribute(Item(0,17), Item(0,14));
            ' these indexes depend on the column layout FlattenXMLfile produces.
            ret = o.UpdateBlockAttribute(CStr(DataGrid1.Item(i, 17)), CStr(DataGrid1.Item(i, 14)))
            ' Any result other than "OK" is reported with a 1-based row number, e.g. grid row 0
            ' shows as row 1.
            If ret <> "OK" Then MsgBox("Unable to update row " & (i + 1) & ", handle " & DataGrid1.Item(i, 14))
        Next

        ret = o.SaveDrawing(path & "attext.dwg")

        ret = o.CloseDrawing()

        MsgBox("Done!")

    End Sub

    ' set value for single blockattribute value and redo batch
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        ' On Error Resume Next makes any failing statement be skipped, with execution going on to
        ' the next one. A failed drawing call or array access therefore does not end the handler.
        On Error Resume Next

        ' create array of block attribute tag values
        Dim required() As String = New String() {"AttributeHandle", "AttributeTag", "AttributeValue"}
        Dim tagvalues As Object

        ' connect to drawing
        sFile = path & "attext.dwg"
        ' sFile and sMsg are form fields, shared by Button8 through Button15; each handler sets
        ' them before use.
        sMsg = o.OpenDrawing(sFile)
        If sMsg <> "OK" Then
            MsgBox("Unable to open drawing." & vbCrLf & sMsg, MsgBoxStyle.Exclamation, "Drawing Error")
            Exit Sub
        End If

        ' create xml file
        o.CreateXML(path & "file.xml", 1, 0, 0, 0, 0, 0, 0, 0)

        ' break connection with drawing file
        o.CloseDrawing()

        ' send xml to array
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgBlocksAndAttributes, tagvalues, True, "LayerName LIKE 'x*'", required)

        ' When the filter matches nothing, tagvalues is not an array, and the handler stops before
        ' any UBound call.
        If Not IsArray(tagvalues) Then
            MsgBox("Information not found.")
            Exit Sub
        End If

        Dim s As String
        Dim col, row As Integer
        ' Builds one text dump: each cell is followed by ", " and each row ends with a line break.
        ' A 2-row, 3-column array yields two lines of three cells each.
        For row = 0 To UBound(tagvalues, 1)
            For col = 0 To UBound(tagvalues, 2)
                s &= tagvalues(row, col) & ", "
            Next
            s &= vbCrLf
        Next

        MsgBox(s, , "Attribute values before update")

        ' An empty or all-blank entry cancels before the drawing is reopened.
        s = InputBox("Enter new value for tag TITLE_1", "Set Attribute Value")
        If Trim(s) = "" Then Exit Sub

        ' update 
        o.OpenDrawing(sFile)
        ' Updates every row whose tag column equals "TITLE_1", using the handle in column 0 as the
        ' target.
        For row = 0 To UBound(tagvalues, 1)
            If tagvalues(row, 1) = "TITLE_1" Then o.UpdateBlockAttribute(s, tagvalues(row, 0))
        Next
        ' Saving commits the updates; the drawing is then reopened so the regenerated XML reflects
        ' the saved file.
        o.SaveDrawing(sFile)

        ' repopulate array of block attribute tag values
        o.OpenDrawing(sFile)
        ' Regenerates file.xml from the saved drawing and closes the drawing before reading, so
        ' the dump shows the new values.
        o.CreateXML(path & "file.xml", 1, 0, 0, 0, 0, 0, 0, 0)
        o.CloseDrawing()
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgBlocksAndAttributes, tagvalues, True, "LayerName LIKE 'x*'", required)

        s = ""
        For row = 0 To UBound(tagvalues, 1)
            For col = 0 To UBound(tagvalues, 2)
                s &= tagvalues(row, col) & ", "
            Next
            s &= vbCrLf
        Next

        MsgBox(s, , "Attribute values after update")

        s = InputBox("Enter attribute value to search for", "Set Attribute Value")
        If Trim(s) = "" Then Exit Sub

        Dim rep As String = InputBox("Enter replacement text", "Set Replacement Value")
        If Trim(rep) = "" Then Exit Sub

        ' update 
        o.OpenDrawing(sFile)
        For row = 0 To UBound(tagvalues, 1)
            ' InStr with text comparison ignores case and returns the match position, which is
            ' taken as True when above zero. Searching "street" in "Main Street" returns 6.
            If InStr(1, tagvalues(row, 2), s, CompareMethod.Text) Then
                ' Replace with text comparison swaps every case-insensitive occurrence and keeps
                ' the rest of the value. "Main Street" with search "street" and replacement "Road"
                ' becomes "Main Road".
                o.UpdateBlockAttribute(Replace(tagvalues(row, 2), s, rep, 1, , CompareMethod.Text), tagvalues(row, 0))
            End If
        Next
        o.SaveDrawing(sFile)

        ' repopulate array of block attribute tag values
        o.OpenDrawing(sFile)
        o.CreateXML(path & "file.xml", 1, 0, 0, 0, 0, 0, 0, 0)
        ' The drawing stays open while this XML is read; it is closed at the end of the handler.
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgBlocksAndAttributes, tagvalues, True, "LayerName LIKE 'x*'", required)

        s = ""
        For row = 0 To UBound(tagvalues, 1)
            For col = 0 To UBound(tagvalues, 2)
                s &= tagvalues(row, col) & ", "
            Next
            s &= vbCrLf
        Next
        MsgBox(s, , "Attribute values after update")


        ' disconnect from drawing file to avoid locking
        o.CloseDrawing()

    End Sub

    Dim sFile, sMsg As String
    ' set value for single block and redo 
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click

        ' Same read, edit and reread cycle as Button8, but on text entities addressed by handle
        ' instead of block attributes.
        On Error Resume Next

        ' create array of text handles and values
        Dim required() As String = New String() {"Handle", "Value"}
        Dim tagvalues As Object

        ' connect to drawing
        sFile = path & "attext.dwg"
        sMsg = o.OpenDrawing(sFile)
        If sMsg <> "OK" Then
            MsgBox("Unable to open drawing." & vbCrLf & sMsg, MsgBoxStyle.Exclamation, "Drawing Error")
            Exit Sub
        End If

        ' create xml file
        o.CreateXML(path & "file.xml", 0, 0, 0, 0, 0, 0, 0, 1)

        ' break connection with drawing file
        o.CloseDrawing()

        ' send xml to array
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgText, tagvalues, True, "Block = 'd00005d1' AND Value LIKE 'farmington*'", required)

        If Not IsArray(tagvalues) Then
            MsgBox("Information not found.")
            Exit Sub
        End If

        Dim s As String
        Dim col, row As Integer
        For row = 0 To UBound(tagvalues, 1)
            For col = 0 To UBound(tagvalues, 2)
                s &= tagvalues(row, col) & ", "
            Next
            s &= vbCrLf
        Next

        MsgBox(s, , "Text values before update")

        ' The same string s is later embedded in the filter that finds the edited entities again.
        s = InputBox("Enter new value for text", "Set Text Value")
        If Trim(s) = "" Then Exit Sub

        ' update 
        o.OpenDrawing(sFile)
        For row = 1 To UBound(tagvalues, 1)
            o.UpdateText(s, tagvalues(row, 0))
        Next
        o.SaveDrawing(sFile)


        ' repopulate array of text values
        o.OpenDrawing(sFile)
        o.CreateXML(path & "file.xml", 0, 0, 0, 0, 0, 0, 0, 1)
        ' Finds the edited texts by their new value. Single quotes are doubled so the value stays
        ' one literal: O'Neil becomes 'O''Neil'.
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgText, tagvalues, True, "Value = '" & s.Replace("'", "''") & "'", required)

        s = ""
        For row = 0 To UBound(tagvalues, 1)
            For col = 0 To UBound(tagvalues, 2)
                s &= tagvalues(row, col) & ", "
            Next
            s &= vbCrLf
        Next

        MsgBox(s, , "Text values after update")

        ' reset text values
        o.OpenDrawing(sFile)
        ' Writes the fixed text back to the rows found by the value filter, putting the drawing
        ' back in its starting state.
        For row = 1 To UBound(tagvalues, 1)
            o.UpdateText("FARMINGTON HILLS, MI", tagvalues(row, 0))
        Next
        o.SaveDrawing(sFile)

        ' disconnect from drawing file to avoid locking
        o.CloseDrawing()

    End Sub

    ' batch block attribute values
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        ' Same as Button8, but the edits go through FindAndReplaceBlockAttributes in one call per
        ' change instead of a per-handle loop.
        On Error Resume Next

        ' create array of block attribute tag values
        Dim required() As String = New String() {"AttributeHandle", "AttributeTag", "AttributeValue"}
        Dim tagvalues As Object

        ' connect to drawing
        sFile = path & "attext.dwg"
        sMsg = o.OpenDrawing(sFile)
        If sMsg <> "OK" Then
            MsgBox("Unable to open drawing." & vbCrLf & sMsg, MsgBoxStyle.Exclamation, "Drawing Error")
            Exit Sub
        End If

        ' create xml file
        o.CreateXML(path & "file.xml", 1, 0, 0, 0, 0, 0, 0, 0)

        ' break connection with drawing file
        o.CloseDrawing()

        ' send xml to array
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgBlocksAndAttributes, tagvalues, True, "LayerName LIKE 'x*'", required)

        If Not IsArray(tagvalues) Then
            MsgBox("Information not found.")
            Exit Sub
        End If

        Dim s As String
        Dim col, row As Integer
        For row = 0 To UBound(tagvalues, 1)
            For col = 0 To UBound(tagvalues, 2)
                s &= tagvalues(row, col) & ", "
            Next
            s &= vbCrLf
        Next

        MsgBox(s, , "Attribute values before update")

        s = InputBox("Enter new value for tag TITLE_1", "Set Attribute Value")
        If Trim(s) = "" Then Exit Sub

        ' update 
        o.OpenDrawing(sFile)
        ' The return value lands in col, which the next dump loop then overwrites as its column
        ' index. The three True flags differ from the all-False call further down.
        col = o.FindAndReplaceBlockAttributes("title_1", s, True, True, True, False, "", Nothing)
        o.SaveDrawing(sFile)


        ' repopulate array of block attribute tag values
        o.OpenDrawing(sFile)
        o.CreateXML(path & "file.xml", 1, 0, 0, 0, 0, 0, 0, 0)
        o.CloseDrawing()
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgBlocksAndAttributes, tagvalues, True, "LayerName LIKE 'x*'", required)

        s = ""
        For row = 0 To UBound(tagvalues, 1)
            For col = 0 To UBound(tagvalues, 2)
                s &= tagvalues(row, col) & ", "
            Next
            s &= vbCrLf
        Next
        MsgBox(s, , "Attribute values after update")


        ' now, find 'new value' change to 'old value'
        s = InputBox("Enter attribute value to search for", "Set Attribute Value")
        If Trim(s) = "" Then Exit Sub

        Dim rep As String = InputBox("Enter replacement text", "Set Replacement Value")
        If Trim(rep) = "" Then Exit Sub

        o.OpenDrawing(sFile)
        ' Same method with every flag False, searching for the user's text and replacing it with
        ' the second input.
        col = o.FindAndReplaceBlockAttributes(s, rep, False, False, False, False, "", Nothing)
        o.SaveDrawing(sFile)

        ' repopulate array of block attribute tag values
        o.OpenDrawing(sFile)
        o.CreateXML(path & "file.xml", 1, 0, 0, 0, 0, 0, 0, 0)
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgBlocksAndAttributes, tagvalues, True, "LayerName LIKE 'x*'", required)

        s = ""
        For row = 0 To UBound(tagvalues, 1)
            For col = 0 To UBound(tagvalues, 2)
                s &= tagvalues(row, col) & ", "
            Next
            s &= vbCrLf
        Next
        MsgBox(s, , "Attribute values after update")

        ' disconnect from drawing file to avoid locking
        o.CloseDrawing()

    End Sub

    ' batch values
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' Same as Button9, but the text is changed by one FindAndReplaceText call limited to block
        ' d00005d1, not per handle.
        On Error Resume Next

        ' create array of text handles and values
        Dim required() As String = New String() {"Handle", "Value"}
        Dim tagvalues As Object

        ' connect to drawing
        sFile = path & "attext.dwg"
        sMsg = o.OpenDrawing(sFile)
        If sMsg <> "OK" Then
            MsgBox("Unable to open drawing." & vbCrLf & sMsg, MsgBoxStyle.Exclamation, "Drawing Error")
            Exit Sub
        End If

        ' create xml file
        o.CreateXML(path & "file.xml", 0, 0, 0, 0, 0, 0, 0, 1)

        ' break connection with drawing file
        o.CloseDrawing()

        ' send xml to array
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgText, tagvalues, True, "Block = 'd00005d1' AND Value LIKE 'farmington*'", required)

        If Not IsArray(tagvalues) Then
            MsgBox("Information not found.")
            Exit Sub
        End If

        Dim s As String
        Dim col, row As Integer
        For row = 0 To UBound(tagvalues, 1)
            For col = 0 To UBound(tagvalues, 2)
                s &= tagvalues(row, col) & ", "
            Next
            s &= vbCrLf
        Next

        MsgBox(s, , "Text values before update")

        s = InputBox("Enter new value for text", "Set Text Value")
        If Trim(s) = "" Then Exit Sub

        ' update 
        o.OpenDrawing(sFile)
        ' Searches for "farmington" and replaces it with the user's value. The last argument uses
        ' the same block condition as the initial query.
        col = o.FindAndReplaceText("farmington", s, , False, True, False, "Block = 'd00005d1'")
        o.SaveDrawing(sFile)


        ' repopulate array of text values
        o.OpenDrawing(sFile)
        o.CreateXML(path & "file.xml", 0, 0, 0, 0, 0, 0, 0, 1)
        ' Finds the changed entities by their new value, with quotes doubled as in Button9.
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgText, tagvalues, True, "Value = '" & s.Replace("'", "''") & "'", required)

        s = ""
        For row = 0 To UBound(tagvalues, 1)
            For col = 0 To UBound(tagvalues, 2)
                s &= tagvalues(row, col) & ", "
            Next
            s &= vbCrLf
        Next
        MsgBox(s, , "Text values after update")

        ' reset text values
        o.OpenDrawing(sFile)
        ' Writes the fixed text back to the rows found after the replacement.
        For row = 1 To UBound(tagvalues, 1)
            o.UpdateText("FARMINGTON HILLS, MI", tagvalues(row, 0))
        Next
        o.SaveDrawing(sFile)
        ' disconnect from drawing file to avoid locking
        o.CloseDrawing()

    End Sub

    ' set layer state
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click

        ' Lists all layers, turns each one off, then each one on, saving and listing again after
        ' each pass.
        On Error Resume Next

        ' connect to drawing
        sFile = path & "attext.dwg"
        sMsg = o.OpenDrawing(sFile)
        If sMsg <> "OK" Then
            MsgBox("Unable to open drawing." & vbCrLf & sMsg, MsgBoxStyle.Exclamation, "Drawing Error")
            Exit Sub
        End If

        ' create xml file
        o.CreateXML(path & "file.xml", 0, 0, 0, 1, 0, 0, 0, 0)

        ' send xml to array
        Dim v As Object
        ' No filter is given, so every layer row comes back.
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgLayers, v, True)

        If Not IsArray(v) Then
            MsgBox("Information not found.")
            Exit Sub
        End If

        Dim s As String
        Dim col, row As Integer
        For row = 0 To UBound(v, 1)
            For col = 0 To UBound(v, 2)
                s &= v(row, col) & ", "
            Next
            s &= vbCrLf
        Next
        ' The title reports the array size. UBound values of 4 and 7 give "rows: 5 cols: 8".
        MsgBox(s, , "rows: " & (UBound(v, 1) + 1) & " cols: " & UBound(v, 2) + 1)

        MsgBox("Set all layers off")
        ' Turns every listed layer off.
        For row = 0 To UBound(v, 1)
            ' Column 0 of each layer row is passed as the name for SetLayerState.
            o.SetLayerState(v(row, 0), DWGminer.LayerStateType.dwgOff)
        Next

        ' Saves, then rebuilds the XML from the still-open drawing, so the next dump shows the
        ' layer states after the change.
        o.SaveDrawing(path & "attext.dwg")
        o.CreateXML(path & "file.xml", 0, 0, 0, 1, 0, 0, 0, 0)
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgLayers, v, True)
        s = ""
        For row = 0 To UBound(v, 1)
            For col = 0 To UBound(v, 2)
                s &= v(row, col) & ", "
            Next
            s &= vbCrLf
        Next
        MsgBox(s, , "rows: " & (UBound(v, 1) + 1) & " cols: " & UBound(v, 2) + 1)


        MsgBox("Set all layers on")
        ' v now holds the rows reread after the off pass, so the same layer names are switched
        ' back on.
        For row = 0 To UBound(v, 1)
            o.SetLayerState(v(row, 0), DWGminer.LayerStateType.dwgOn)
        Next

        o.SaveDrawing(path & "attext.dwg")
        o.CreateXML(path & "file.xml", 0, 0, 0, 1, 0, 0, 0, 0)
        ' The drawing is closed only after the last XML is written; the final read works from that
        ' file.
        o.CloseDrawing()
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgLayers, v, True)
        s = ""
        For row = 0 To UBound(v, 1)
            For col = 0 To UBound(v, 2)
                s &= v(row, col) & ", "
            Next
            s &= vbCrLf
        Next
        MsgBox(s, , "rows: " & (UBound(v, 1) + 1) & " cols: " & UBound(v, 2) + 1)


    End Sub

    ''' <summary>
    ''' Exports the drawing to file.dxf and shows the result in Notepad.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click

        On Error Resume Next

        ' connect to drawing
        sFile = path & "attext.dwg"
        sMsg = o.OpenDrawing(sFile)
        If sMsg <> "OK" Then
            MsgBox("Unable to open drawing." & vbCrLf & sMsg, MsgBoxStyle.Exclamation, "Drawing Error")
            Exit Sub
        End If

        ' Passes 16 and the version enum value as the remaining arguments, then closes the drawing
        ' once the DXF is written.
        o.CreateDXF(path & "file.dxf", 16, DWGminer.AutoCADversionType.dwgVersion2004)
        o.CloseDrawing()

        ' The path is wrapped in doubled quotes, so a directory with spaces reaches Notepad as one
        ' argument.
        Shell("notepad.exe """ & path & "file.dxf""", AppWinStyle.NormalFocus)

    End Sub


    ''' <summary>
    ''' Writes block attributes from attext.dwg to a new workbook, then appends rows from a second
    ''' drawing below them in the same workbook.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click

        MsgBox("This demo extracts block attribute values from 2 drawings and creates an Excel workbook containing the information.")

        If xlver = -1 Then
            MsgBox("Excel must be installed to perform this operation", MsgBoxStyle.Exclamation)
        End If

        ' create array of block attribute tag values
        Dim tagvalues As Object = Nothing

        ' connect to drawing
        sFile = path & "attext.dwg"
        sMsg = o.OpenDrawing(sFile)
        If sMsg <> "OK" Then
            MsgBox("Unable to open drawing." & vbCrLf & sMsg, MsgBoxStyle.Exclamation, "Drawing Error")
            Exit Sub
        End If

        Dim fh As Boolean
        ' fh defaults to False; answering Yes sets it. It controls both the heading row of the
        ' first array and the matching ArrayToExcel flag.
        If MsgBox("Include field headings?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Field Headings") = MsgBoxResult.Yes Then fh = True

        o.CreateBlockAttributeArray(tagvalues, , , , , DWGminer.DrawingFieldType.dwgDrawingFullName, fh)

        ' disconnect from drawing file to avoid locking
        o.CloseDrawing()

        If Not IsArray(tagvalues) Then
            MsgBox("Information not found.")
            Exit Sub
        End If

        ' col is set to the first array's row count and used as the start row of the second
        ' export. With rows 0 to 9, col is 10, and the second export starts at row 11, just below.
        Dim col As Integer

        Dim xlfile As String = path & "new.xls"
        If xlver > 11 Then xlfile &= "x"
        If File.Exists(xlfile) Then Kill(xlfile)


        ' put attribute data in Excel workbook
        o.ArrayToExcel(CType(tagvalues, System.Array), 1, 1, "", False, xlfile, 1, "", "", True, False, True, _
            IIf(fh, True, False), _
            False, False, "Block Attribute Values", True)

        ' add a row and current values from Drawing 2
        col = UBound(tagvalues, 1) + 1

        ' connect to drawing file 2
        sFile = path & "attext2.dwg"
        ' The second drawing is made by copying the first when it is missing, so the demo runs
        ' with only attext.dwg present.
        If Not File.Exists(sFile) Then FileCopy(path & "attext.dwg", sFile)

        sMsg = o.OpenDrawing(sFile)
        If sMsg <> "OK" Then
            MsgBox("Unable to open drawing." & vbCrLf & sMsg, MsgBoxStyle.Exclamation, "Drawing Error")
            Exit Sub
        End If

        o.CreateBlockAttributeArray(tagvalues, , , , , DWGminer.DrawingFieldType.dwgDrawingFullName, False)

        ' Four attribute tag names are passed as the last argument. The array from this call is
        ' the one appended to the workbook.
        Dim required() As String = New String() {"TITLE_1", "TITLE_2", "CUSTOMER'S_NAME", "RB"}
        o.CreateBlockAttributeArray(tagvalues, , , , , DWGminer.DrawingFieldType.dwgDrawingFullName, False, required)

        ' disconnect from drawing file to avoid locking
        o.CloseDrawing()

        If Not IsArray(tagvalues) Then
            MsgBox("Information not found.")
            Exit Sub
        End If

        ' Starts at row col+1 in column 1. This call names xlfile in the fourth slot with True
        ' instead of the sixth, and passes False where the first call passed fh.
        o.ArrayToExcel(CType(tagvalues, System.Array), col + 1, 1, xlfile, True, "", 1, "", "", False, False, False, False, False, False, "", True)

    End Sub

    ''' <summary>
    ''' Deletes every TITLE_1 attribute from a copy of the drawing and shows the attributes before
    ''' and after.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click

        On Error Resume Next

        ' Works on copy.dwg, overwriting any earlier copy, so the deletions never touch
        ' attext.dwg.
        FileCopy(path & "attext.dwg", path & "copy.dwg")

        ' create array of block attribute tag values
        Dim required() As String = New String() {"AttributeHandle", "AttributeTag", "AttributeValue"}
        Dim tagvalues As Object

        ' connect to drawing
        sFile = path & "copy.dwg"
        sMsg = o.OpenDrawing(sFile)
        If sMsg <> "OK" Then
            MsgBox("Unable to open drawing." & vbCrLf & sMsg, MsgBoxStyle.Exclamation, "Drawing Error")
            Exit Sub
        End If

        ' create xml file
        o.CreateXML(path & "file.xml", 1)

        ' break connection with drawing file
        o.CloseDrawing()

        ' send xml to array
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgBlocksAndAttributes, tagvalues, True, "LayerName LIKE 'x*'", required)

        If Not IsArray(tagvalues) Then
            MsgBox("Information not found.")
            Exit Sub
        End If

        Dim s As String
        Dim col, row, i As Integer
        For row = 0 To UBound(tagvalues, 1)
            For col = 0 To UBound(tagvalues, 2)
                s &= tagvalues(row, col) & ", "
            Next
            s &= vbCrLf
        Next
        MsgBox(s, , "Attributes before delete")


        o.OpenDrawing(sFile)
        ' Deletes each row whose tag is TITLE_1 by its handle in column 0. i counts the deletions
        ' reported below.
        For row = 0 To UBound(tagvalues, 1)
            If tagvalues(row, 1) = "TITLE_1" Then
                o.DeleteObject(tagvalues(row, 0))
                i += 1
            End If
        Next
        o.SaveDrawing(sFile)

        MsgBox(i & " attributes with tag = 'TITLE_1' have been deleted.")

        ' check deletion of one attribute per block
        o.OpenDrawing(sFile)
        ' Rebuilds the XML from the saved copy, so the second dump shows only the attributes that
        ' remain.
        o.CreateXML(path & "file.xml", 1)
        o.XMLfileToArray(path & "file.xml", DWGminer.ChapterType.dwgBlocksAndAttributes, tagvalues, True, "LayerName LIKE 'x*'", required)
        ' disconnect from drawing file to avoid locking
        o.CloseDrawing()

        s = ""
        For row = 0 To UBound(tagvalues, 1)
            For col = 0 To UBound(tagvalues, 2)
                s &= tagvalues(row, col) & ", "
            Next
            s &= vbCrLf
        Next
        MsgBox(s, , "Attributes after delete")

    End Sub

    ''' <summary>
    ''' Opens a fixed web address in the shell's default handler.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        System.Diagnostics.Process.Start("https://www.regnow.com/softsell/nph-softsell.cgi?item=YOUR_ITEM_ID")
    End Sub
End Class
