/*
 * Runs demo operations on drawing files in the working directory through one shared DWGminer
 * object created on load. Most handlers open attext.dwg, export chosen chapters to an XML file,
 * close the drawing, then read that XML back into a two-dimensional array filtered by a row
 * expression. The array goes to an exporter (workbook, HTML, CSV, ListView, DataGrid), or its
 * handles are used to edit the drawing. Editing handlers then reopen, change objects by handle,
 * save and export again to show the result. Button6 must run before Button7, because Button7
 * writes back the grid rows that Button6 counted.
 */
using System.Windows.Forms;
using System;
using System.Drawing;
using System.IO;
using System.Data;
using GardeVel;

namespace CSharp_Demo
{
public partial class Form1 : System.Windows.Forms.Form
{
	private System.Windows.Forms.Button button16;
	/// <summary>
	/// Folder that holds every input and output file; the trailing backslash lets handlers append
	/// bare file names, e.g. a current directory of C:\demo gives C:\demo\attext.dwg.
	/// </summary>
	string path = System.Environment.CurrentDirectory + "\\";
	/// <summary>
	/// Shared across all handlers and assigned only in Form1_Load, so no handler can run before the
	/// form has loaded.
	/// </summary>
	GardeVel.DWGminer o;
	/// <summary>
	/// Compared with -1 to show a notice, and with 11 to pick the workbook file suffix.
	/// </summary>
	int xlver;
	int dcols;
	/// <summary>
	/// Row count of the grid table, set by Button6 and used by Button7 as its loop bound; it stays
	/// 0 until Button6 succeeds.
	/// </summary>
	int drows;
	/// <summary>
	/// Path and status of the most recent OpenDrawing, shared by the handlers that check for "OK"
	/// before going on.
	/// </summary>
	string sFile;
	string sMsg;
	/// <summary>
	/// Creates the DWGminer object and the three ListView columns once, so Button5 only has to
	/// clear and refill the rows.
	/// </summary>
	private void Form1_Load(System.Object sender, System.EventArgs e)
	{
	   o = new GardeVel.DWGminer();
	   // Widths of 300, 100 and 50 pixels for the Drawing, Name and Display columns that Button5's
	   // layer array fills.
	   ListView1.Columns.Add("Drawing", 300, System.Windows.Forms.HorizontalAlignment.Left);
	   ListView1.Columns.Add("Name", 100, System.Windows.Forms.HorizontalAlignment.Left);
	   ListView1.Columns.Add("Display", 50, System.Windows.Forms.HorizontalAlignment.Left);
	  try {
	   // Only this constant is ever stored on success, so later checks of xlver > 11 keep the .xls
	   // suffix.
	   xlver = 11;
	 }
	 catch (Exception z) {
	   xlver = - 1;
	   MessageBox.Show(z.ToString());
	 }
	}
	/// <summary>
	/// Builds the block attribute array straight from the open drawing without an XML step, writes
	/// it to a workbook and opens that workbook.
	/// </summary>
	private void Button1_Click(System.Object sender, System.EventArgs e)
	{
	   string msg="";
	   int n=0;
	   if (xlver == - 1) {
	      MessageBox.Show("Excel must be installed to perform this operation","Excel Required");
	   }
	   msg = null;
	   n = 0;
	   object array = null;
	   // The status string from OpenDrawing is stored but not checked here, unlike the later
	   // handlers.
	   msg = o.OpenDrawing(path + "attext.dwg","");
	   n = o.CreateBlockAttributeArray(ref array,GardeVel.DWGminer.DrawingSpaceType.dwgModel,"","","",GardeVel.DWGminer.DrawingFieldType.dwgDrawingFullName,true,null);
	   msg = o.CloseDrawing();
	   // A null array means the extraction returned nothing; in that case no workbook is written.
	   if (array == null) {
	      MessageBox.Show("empty");
	   }
	   else {
	      string xlfile = path + "attext.xls";
	      // Adds an x to the suffix, so attext.xls becomes attext.xlsx when xlver is above 11.
	      if (xlver > 11) {
	         xlfile = xlfile + "x";
	      }
	      // The old file is deleted first, so the existence check after the export shows whether
	      // this run wrote it.
	      if (System.IO.File.Exists(xlfile)) {
	         System.IO.File.Delete(xlfile);
	      }
	      n = o.ArrayToExcel(((System.Array)array),1,1,"",false,xlfile,1,"","",true,false,true,true,false,false,"Block Attribute Values",true);
	      // Forces a collection and waits for finalizers before the file check and launch.
	      System.GC.Collect();
	      System.GC.WaitForPendingFinalizers();
	      if (System.IO.File.Exists(xlfile)) {
	         // Opens the file with whatever program the shell associates with its extension.
	         System.Diagnostics.Process.Start(xlfile);
	      }
	      else {
	         MessageBox.Show("File not found: " + xlfile);
	      }
	   }
	}
	/// <summary>
	/// Same export as Button1, but the data takes the XML route, so a row filter can keep only
	/// model-space blocks on layer xt.
	/// </summary>
	private void Button2_Click(object sender, System.EventArgs e)
	{
	   string msg="";
	   int n=0;
	   if (xlver == - 1) {
	      MessageBox.Show("Excel must be installed to perform this operation","Excel Required");
	   }
	   msg = null;
	   n = 0;
	   object array = null;
	   
	   msg = o.OpenDrawing(path + "attext.dwg","");
	   // CreateXML's eight flags pick which chapters are written. In this file, the first flag
	   // pairs with ChapterType.dwgBlocksAndAttributes, the fourth with dwgLayers and the last with dwgText. The
	   // chapter read back must be one that was written.
	   msg = o.CreateXML(path + "attext.xml",1,0,0,0,0,0,0,0);
	   msg = o.CloseDrawing();
	   // The filter string selects rows by LAYOUT and LAYERNAME; the result overwrites array
	   // through the ref argument.
	   n = o.XMLfileToArray(path + "attext.xml",GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes,ref array,true,"LAYOUT = 'model' AND LAYERNAME = 'xt'",null,GardeVel.DWGminer.DrawingFieldType.dwgDrawingFullName);
	   
	   string xltype = path + "block.xls";
	   if (xlver > 11) {
	      xltype = xltype + "x";
	   }
	   if (System.IO.File.Exists(xltype)) {
	      System.IO.File.Delete(xltype);
	   }
	   n = o.ArrayToExcel(((System.Array)array),1,1,"",false,xltype,1,"","",true,false,true,true,false,false,"Block Attribute Values",true);
      
	   System.GC.Collect();
	   System.GC.WaitForPendingFinalizers();
	   if (System.IO.File.Exists(xltype)) {
	      System.Diagnostics.Process.Start(xltype);
	   }
	   else {
	      MessageBox.Show("File not found: " + xltype);
	   }
	}
	/// <summary>
	/// Exports model-space block attributes through XML into an HTML table, passing image.jpg from
	/// the same folder, then opens the page.
	/// </summary>
	private void Button3_Click(object sender, System.EventArgs e)
	{
	   string msg = null;
	   int n = 0;
	   object array = null;
	   msg = o.OpenDrawing(path + "attext.dwg","");
	   msg = o.CreateXML(path + "attext.xml",1,0,0,0,0,0,0,0);
	   msg = o.CloseDrawing();
	   n = o.XMLfileToArray(path + "attext.xml",GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes,ref array,true,"LAYOUT = 'model'",null,GardeVel.DWGminer.DrawingFieldType.dwgDrawingFullName);
	   if (System.IO.File.Exists(path + "attext.htm")) {
	      System.IO.File.Delete(path + "attext.htm");
	   }
	   // The titles, image path, colours, border and padding values go straight into the generated
	   // page; the array is passed as produced by XMLfileToArray.
	   n = o.ArrayToHTMLFile(((System.Array)array),path + "attext.htm","ATTEXT.DWG","ATTEXT.DWG",path + "image.jpg","",GardeVel.DWGminer.TableAlignType.dwgCenter,"","#FFD700",1,"black",2,2,10,GardeVel.DWGminer.TableAlignType.dwgLeft,false,true,false,18,false);
	   if (System.IO.File.Exists(path + "attext.htm")) {
	      System.Diagnostics.Process.Start(path + "attext.htm");
	   }
	   else {
	      MessageBox.Show("File not found: " + path + "attext.htm");
	   }
	}
	/// <summary>
	/// Writes the model-space block attributes to a comma-separated file, then opens it with its
	/// associated program.
	/// </summary>
	private void Button4_Click(object sender, System.EventArgs e)
	{
	   string msg = null;
	   int n = 0;
	   object array = null;
	   msg = o.OpenDrawing(path + "attext.dwg","");
	   msg = o.CreateXML(path + "attext.xml",1,0,0,0,0,0,0,0);
	   msg = o.CloseDrawing();
	   n = o.XMLfileToArray(path + "attext.xml",GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes,ref array,true,"LAYOUT = 'model'",null,GardeVel.DWGminer.DrawingFieldType.dwgDrawingFullName);
	   if (System.IO.File.Exists(path + "attext.csv")) {
	      System.IO.File.Delete(path + "attext.csv");
	   }
	   // The third argument is the field separator, so swapping "," for "\t" would give
	   // tab-separated output under the same .csv name.
	   n = o.ArrayToTextFile(((System.Array)array),path + "attext.csv",",",true,false);
	   if (System.IO.File.Exists(path + "attext.csv")) {
	      System.Diagnostics.Process.Start(path + "attext.csv");
	   }
	   else {
	      MessageBox.Show("File not found: " + path + "attext.csv");
	   }
	}
	/// <summary>
	/// Fills ListView1 with layers whose names start with x; the old rows are cleared first so
	/// repeated clicks don't pile up rows.
	/// </summary>
	private void Button5_Click(object sender, System.EventArgs e)
	{
	   int n = 0;
	   string msg = null;
	   object array = null;
	   ListView1.Items.Clear();
	   msg = o.OpenDrawing(path + "attext.dwg","");
	   // Only the fourth flag is set, so the XML holds just the layer chapter that the next call
	   // reads.
	   msg = o.CreateXML(path + "attext.xml",0,0,0,1,0,0,0,0);
	   msg = o.CloseDrawing();
	   // LIKE 'x%' keeps layer names beginning with x; this call passes false where the other
	   // extractions pass true.
	   n = o.XMLfileToArray(path + "attext.xml",GardeVel.DWGminer.ChapterType.dwgLayers,ref array,false,"NAME LIKE 'x%'",null,GardeVel.DWGminer.DrawingFieldType.dwgDrawingFullName);
	   n = o.ArrayToListView(array,ListView1,null);
	}
	/// <summary>
	/// Flattens the block chapter into flat.xml, binds it to DataGrid1 filtered to layers starting
	/// with x and sorted by Layout then AttributeTag, and records the table size for Button7.
	/// </summary>
	private void Button6_Click(object sender, System.EventArgs e)
	{
	   int n = 0;
	   string msg;
	   DataSet ds;
	   msg = o.OpenDrawing(path + "attext.dwg","");
	   msg = o.CreateXML(path + "attext.xml",1,0,0,0,0,0,0,0);
	   msg = o.CloseDrawing();
	   // The grid is loaded from flat.xml, not attext.xml, so the two files must both be rewritten
	   // on each click to stay in step.
	   n = o.FlattenXMLfile(path + "attext.xml",path + "flat.xml",GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes,GardeVel.DWGminer.DrawingFieldType.dwgDrawingFullName);
	   ds = (System.Data.DataSet)o.XMLFileToDataGrid(path + "flat.xml",DataGrid1,"LayerName LIKE 'x%'","Layout,AttributeTag");
	   
	   // A null DataSet leaves dcols and drows as they were, so Button7 would still use the row
	   // count of an earlier load.
	   if (ds == null) {
	      MessageBox.Show("Unable to open");
	   }
	   else {
	      System.Data.DataTable dt = ds.Tables[0];
	      dcols = dt.Columns.Count;
	      // Button7 loops exactly this many rows, so rows added in the grid afterwards are not
	      // written back.
	      drows = dt.Rows.Count;
	      MessageBox.Show("Make some changes in column 'AttributeValue' then click button 'Update Block Attribute Values'");
	   }
	}
	/// <summary>
	/// Writes the edited grid values back into attext.dwg by handle, one row at a time, then saves
	/// once and closes.
	/// </summary>
	private void Button7_Click(object sender, System.EventArgs e)
	{
	   string ret = o.OpenDrawing(path + "attext.dwg","");
	   // drows is set only by Button6, so before the grid is filled no row is updated. The value
	   // comes from column 17 and the handle from column 14 of flat.xml, in the grid's sorted order.
	   for (int i = 0; i < drows; i++) {
	      ret = o.UpdateBlockAttribute(Convert.ToString(DataGrid1[i,17]),Convert.ToString(DataGrid1[i,14]));
	      // Any status other than "OK" gets a message with the 1-based row number, and the loop
	      // goes on to the next row.
	      if (ret != "OK") {
	         MessageBox.Show("Unable to update row " + (i + 1) + ", handle " + DataGrid1[i,14]);
	      }
	   }
	   // Saves over the same file once all rows are done, so a row that failed leaves the rest of
	   // the changes in place.
	   ret = o.SaveDrawing(path + "attext.dwg",GardeVel.DWGminer.SaveAutoCADversionType.dwgSaveAsDefault);
	   ret = o.CloseDrawing();
	   MessageBox.Show("Done!");
	}
	/// <summary>
	/// Three rounds on attribute handle, tag and value rows from layers starting with x: show the
	/// values, set every TITLE_1 to a typed value, then replace whole values that match a typed
	/// search text.
	/// </summary>
	private void Button8_Click(object sender, System.EventArgs e)
	{
	   object vResult = null;
	   // These three names fix the column order: 0 is the handle, 1 the tag, 2 the value, which
	   // the loops below rely on.
	   string[] flds = new string[]{"AttributeHandle","AttributeTag","AttributeValue"};
	   sFile = path + "attext.dwg";
	   sMsg = o.OpenDrawing(sFile,"");
	   if (sMsg != "OK") {
	      MessageBox.Show("Unable to open drawing.\n" + sMsg, "Drawing Error");
	      return ;
	   }
	   o.CreateXML(path + "file.xml",1,0,0,0,0,0,0,0);
	   o.CloseDrawing();
	   // dwgNone is passed for the drawing field, so no drawing-name column is added and the three
	   // columns stay as listed in flds.
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes,ref vResult,true,"LayerName LIKE 'x%'",flds,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   if (vResult == null) {
	      MessageBox.Show("Information not found.");
	      return ;
	   }
	   int nc = 0;
	   int n = 0;
	   string s = null;
	   string msg = null;
	   System.Array v = (System.Array)vResult;
	   // foreach walks a two-dimensional array row by row, so counting to 3 ends each printed line
	   // after one full row, e.g. "h1, TITLE_1, A, \n".
	   foreach (object j  in v) {
	      msg += j + ", ";
	      nc++;
	      if (nc == 3) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Attribute values before update");
	   msg = null;
	   // InputBox puts its first argument in the title bar and its second in the label; a non-OK
	   // result ends the handler with the drawing unchanged.
	   if (InputBox("Enter new value for tag TITLE_1","Set Attribute Value",ref msg) != System.Windows.Forms.DialogResult.OK) {
	      return ;
	   }
	   if (msg == null) {
	      return ;
	   }
	   o.OpenDrawing(sFile,"");
	   string p = "";
	   // Elements come in order handle, tag, value, so when the current element is the tag
	   // TITLE_1, p still holds that row's handle from the step before.
	   foreach (string i  in v) {
	      // This match is exact and case-sensitive, so a tag stored as title_1 would not be
	      // updated.
	      if (i == "TITLE_1") {
	         o.UpdateBlockAttribute(msg,p);
	      }
	      // p is overwritten on every element, so it always trails the loop by one cell.
	      p = i;
	   }
	   // Saves before reopening, so the export that follows reads the updated values from disk.
	   o.SaveDrawing(sFile,GardeVel.DWGminer.SaveAutoCADversionType.dwgSaveAsDefault);
	   o.OpenDrawing(sFile,"");
	   o.CreateXML(path + "file.xml",1,0,0,0,0,0,0,0);
	   o.CloseDrawing();
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes,ref vResult,true,"LayerName LIKE 'x%'",flds,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   msg = null;
	   v = (System.Array)vResult;
	   nc = 0;
	   foreach (object j  in v) {
	      msg += j + ", ";
	      nc++;
	      if (nc == 3) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Attribute values after update");
	   msg = null;
	   if (InputBox("Enter attribute value to search for","Set Attribute Value",ref msg) != System.Windows.Forms.DialogResult.OK) {
	      return ;
	   }
	   if (msg == null) {
	      return ;
	   }
	   if (InputBox("Enter replacement text","Set Replacement Value",ref s) != System.Windows.Forms.DialogResult.OK) {
	      return ;
	   }
	   if (s == null) {
	      return ;
	   }
	   o.OpenDrawing(sFile,"");
	   // GetUpperBound(0) is the last row index, so a six-row array loops n from 0 to 5, and row 0
	   // is tested too.
	   for( n = 0; n <= v.GetUpperBound(0); n++) {
	      // Both sides are lowercased, so only whole values equal to the search text match,
	      // ignoring case; for example Acme matches ACME.
	      if (v.GetValue(n,2).ToString().ToLower() == msg.ToLower()) {
	         // Replace starts at position 1, replaces every occurrence (-1) and compares as text,
	         // so a matched value Acme with search ACME and replacement Beta becomes Beta; the
	         // handle comes from column 0.
	         o.UpdateBlockAttribute(Microsoft.VisualBasic.Strings.Replace(v.GetValue(n,2).ToString(),msg,s,1,-1,Microsoft.VisualBasic.CompareMethod.Text),v.GetValue(n,0).ToString());
	      }
	   }
	   o.SaveDrawing(sFile,GardeVel.DWGminer.SaveAutoCADversionType.dwgSaveAsDefault);
	   o.OpenDrawing(sFile,"");
	   o.CreateXML(path + "file.xml",1,0,0,0,0,0,0,0);
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes,ref vResult,true,"LayerName LIKE 'x*'",flds,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   msg = null;
	   v = (System.Array)vResult;
	   nc = 0;
	   foreach (object j  in v) {
	      msg += j + ", ";
	      nc++;
	      if (nc == 3) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   
	   MessageBox.Show(msg,"Attribute values after update");
	   o.CloseDrawing();
	}
	/// <summary>
	/// Same three rounds as Button8, but each change is one FindAndReplaceBlockAttributes call on
	/// the open drawing instead of a loop over handles.
	/// </summary>
	private void Button10_Click(object sender, System.EventArgs e)
	{
	   object vResult = null;
	   string[] flds = new string[]{"AttributeHandle","AttributeTag","AttributeValue"};
	   sFile = path + "attext.dwg";
	   sMsg = o.OpenDrawing(sFile,"");
	   if (sMsg != "OK") {
	      MessageBox.Show("Unable to open drawing.","Drawing Error");
	      return ;
	   }
	   
	   o.CreateXML(path + "file.xml",1,0,0,0,0,0,0,0);
	   o.CloseDrawing();
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes,ref vResult,true,"LayerName LIKE 'x%'",flds,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   if (vResult == null) {
	      MessageBox.Show("Information not found.");
	      return ;
	   }
	   int nc = 0;
	   int n = 0;
	   string msg = null;
	   string s = null;
	   System.Array v = (System.Array)vResult;
	   foreach (object j  in v) {
	      msg += j + ", ";
	      nc++;
	      if (nc == 3) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Attribute values before update");
	   msg = null;
	   if (InputBox("Enter new value for tag TITLE_1","Set Attribute Value",ref msg) != System.Windows.Forms.DialogResult.OK) {
	      return ;
	   }
	   if (msg == null) {
	      return ;
	   }
	   o.OpenDrawing(sFile,"");
	   // The first argument is the tag name title_1 in lowercase, with three true flags; the count
	   // returned lands in n.
	   n = o.FindAndReplaceBlockAttributes("title_1",msg,true,true,true,false,"",null);
	   o.SaveDrawing(sFile,GardeVel.DWGminer.SaveAutoCADversionType.dwgSaveAsDefault);
	   o.OpenDrawing(sFile,"");
	   o.CreateXML(path + "file.xml",1,0,0,0,0,0,0,0);
	   o.CloseDrawing();
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes,ref vResult,true,"LayerName LIKE 'x%'",flds,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   v = (System.Array)vResult;
	   msg = null;
	   nc = 0;
	   foreach (object j  in v) {
	      msg += j + ", "; nc++;
	      if (nc == 3) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Attribute values after update");
	   msg = null;
	   if (InputBox("Enter attribute value to search for","Set Attribute Value",ref msg) != System.Windows.Forms.DialogResult.OK) {
	      return ;
	   }
	   if (msg == null) {
	      return ;
	   }
	   if (InputBox("Enter replacement text","Set Replacement Value",ref s) != System.Windows.Forms.DialogResult.OK) {
	      return ;
	   }
	   if (s == null) {
	      return ;
	   }
	   o.OpenDrawing(sFile,"");
	   // The second call passes the typed search value and replacement with those three flags set
	   // to false.
	   n = o.FindAndReplaceBlockAttributes(msg,s,false,false,false,false,"",null);
	   o.SaveDrawing(sFile,GardeVel.DWGminer.SaveAutoCADversionType.dwgSaveAsDefault);
	   o.OpenDrawing(sFile,"");
	   o.CreateXML(path + "file.xml",1,0,0,0,0,0,0,0);
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes,ref vResult,true,"LayerName LIKE 'x%'",flds,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   v = (System.Array)vResult;
	   msg = null;
	   nc = 0;
	   foreach (object j  in v) {
	      msg += j + ", "; nc++;
	      if (nc == 3) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Attribute values after update");
	   o.CloseDrawing();
	}
	/// <summary>
	/// Shows text entities in block d00005d1 whose value starts with farmington, sets them all to a
	/// typed value, shows the result, then writes a fixed text back so the demo can run again.
	/// </summary>
	private void Button9_Click(object sender, System.EventArgs e)
	{
	   object vResult = null;
	   // Two columns, handle then value, so the display loops break lines after every second
	   // element.
	   string[] flds = new string[]{"Handle","Value"};
	   sFile = path + "attext.dwg";
	   sMsg = o.OpenDrawing(sFile,"");
	   if (sMsg != "OK") {
	      MessageBox.Show("Unable to open drawing.","Drawing Error");
	      return ;
	   }
	   
	   // Convert.ToInt32 turns false into 0 and true into 1, so only the last flag is set, which
	   // writes the text chapter alone.
	   o.CreateXML(path + "file.xml",Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(true));
	   o.CloseDrawing();
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgText,ref vResult,true,"Block = 'd00005d1' AND Value LIKE 'farmington%'",flds,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   if (vResult == null) {
	      MessageBox.Show("Information not found.");
	      return ;
	   }
	   int nc = 0;
	   int n = 0;
	   string msg = null;
	   string s = null;
	   System.Array v = (System.Array)vResult;
	   foreach (object j  in v) {
	      msg += j + ", "; nc++;
	      if (nc == 2) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Text values before update");
	   msg = null;
	   if (InputBox("Enter new value for text","Set Text Value",ref msg) != System.Windows.Forms.DialogResult.OK) {
	      return ;
	   }
	   o.OpenDrawing(sFile,"");
	   // Starts at row 1, so row 0 is never passed to UpdateText; column 0 gives the handle.
	   for( n = 1;n <= v.GetUpperBound(0); n++) {
	      o.UpdateText(msg,v.GetValue(n,0).ToString());
	   }
	   o.SaveDrawing(sFile,GardeVel.DWGminer.SaveAutoCADversionType.dwgSaveAsDefault);
	   o.OpenDrawing(sFile,"");
	   o.CreateXML(path + "file.xml",Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(true));
	   // Single quotes are doubled so the typed text stays one string literal in the filter, e.g.
	   // O'Neil becomes 'O''Neil'.
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgText,ref vResult,true,"Value = '" + msg.Replace("'", "''") + "'",flds,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   msg = null;
	   v = (System.Array)vResult;
	   nc = 0;
	   foreach (object j  in v) {
	      msg += j + ", "; nc++;
	      if (nc == 2) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Text values after update");
	   o.OpenDrawing(sFile,"");
	   // Puts the fixed text back on every row from 1 found by the value filter, leaving the
	   // drawing ready for the next run.
	   for( n = 1;n <= v.GetUpperBound(0); n++) {
	      o.UpdateText("FARMINGTON HILLS, MI",v.GetValue(n,0).ToString());
	   }
	   o.SaveDrawing(sFile,GardeVel.DWGminer.SaveAutoCADversionType.dwgSaveAsDefault);
	   o.CloseDrawing();
	}
	/// <summary>
	/// Builds a modal prompt with a label, a text box and OK and Cancel buttons; value supplies the
	/// starting text and gets back the box's text whichever button was pressed.
	/// </summary>
	public static System.Windows.Forms.DialogResult InputBox(string title, string promptText, ref string value) 
	{
	    System.Windows.Forms.Form form = new System.Windows.Forms.Form();
	    System.Windows.Forms.Label label = new System.Windows.Forms.Label();
	    System.Windows.Forms.TextBox textBox = new System.Windows.Forms.TextBox();
	    System.Windows.Forms.Button buttonOk = new System.Windows.Forms.Button();
	    System.Windows.Forms.Button buttonCancel = new System.Windows.Forms.Button();
	    
	    form.Text = title;
	    label.Text = promptText;
	    textBox.Text = value;
	    buttonOk.Text = "OK";
	    buttonCancel.Text = "Cancel";
	    // These results close the dialog when clicked, so ShowDialog needs no click handlers.
	    buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
	    buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;

	    label.SetBounds(9, 20, 372, 13);
	    textBox.SetBounds(12, 36, 372, 20);
	    buttonOk.SetBounds(228, 72, 75, 23);
	    buttonCancel.SetBounds(309, 72, 75, 23);

	    label.AutoSize = true;
	    textBox.Anchor = textBox.Anchor | System.Windows.Forms.AnchorStyles.Right;
	    buttonOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
	    buttonCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;

	    form.ClientSize = new System.Drawing.Size(396, 107);
	    form.Controls.AddRange(new System.Windows.Forms.Control[] { label, textBox, buttonOk, buttonCancel });
	    // Width grows to fit the autosized label but never drops below 300, e.g. a label ending at
	    // x 250 gives 300 and one ending at 400 gives 410.
	    form.ClientSize = new System.Drawing.Size(System.Math.Max(300, label.Right + 10), form.ClientSize.Height);
	    form.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
	    form.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
	    form.MinimizeBox = false;
	    form.MaximizeBox = false;
	    // Enter presses OK and Escape presses Cancel.
	    form.AcceptButton = buttonOk;
	    form.CancelButton = buttonCancel;

	    System.Windows.Forms.DialogResult dialogResult = form.ShowDialog();
	    // Read before Dispose, since the text box is disposed together with the form.
	    value = textBox.Text;
	    form.Dispose();
	    return dialogResult;
	}
	/// <summary>
	/// Same flow as Button9, but one FindAndReplaceText call replaces the matched text instead of a
	/// loop over handles.
	/// </summary>
	private void Button11_Click(System.Object sender, System.EventArgs e)
	{
	   object vResult = null;
	   string[] flds = new string[]{"Handle","Value"};
	   sFile = path + "attext.dwg";
	   sMsg = o.OpenDrawing(sFile,"");
	   if (sMsg != "OK") {
	      MessageBox.Show("Unable to open drawing.","Drawing Error");
	      return ;
	   }
	   
	   o.CreateXML(path + "file.xml",Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(true));
	   o.CloseDrawing();
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgText,ref vResult,true,"Block = 'd00005d1' AND Value LIKE 'farmington%'",flds,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   if (vResult == null) {
	      MessageBox.Show("Information not found.");
	      return ;
	   }
	   int nc = 0;
	   int n = 0;
	   string msg = null;
	   string s = null;
	   System.Array v = (System.Array)vResult;
	   foreach (object j in v) {
	      msg += j + ", "; nc++;
	      if (nc == 2) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Text values before update");
	   msg = null;
	   if (InputBox("Enter new value for text","Set Text Value",ref msg) != System.Windows.Forms.DialogResult.OK) {
	      return ;
	   }
	   o.OpenDrawing(sFile,"");
	   // Looks for farmington in single-line text only, limited by the filter to block d00005d1;
	   // the typed text is passed as the replacement.
	   n = o.FindAndReplaceText("farmington",msg,GardeVel.DWGminer.TextType.dwgSingleLine,false,true,false,"Block = 'd00005d1'");
	   o.SaveDrawing(sFile,GardeVel.DWGminer.SaveAutoCADversionType.dwgSaveAsDefault);
	   o.OpenDrawing(sFile,"");
	   o.CreateXML(path + "file.xml",Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(true));
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgText,ref vResult,true,"Value = '" + msg.Replace("'", "''") + "'",flds,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   msg = null;
	   v = (System.Array)vResult;
	   nc = 0;
	   foreach (object j in v) {
	      msg += j + ", "; nc++;
	      if (nc == 2) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Text values after update");
	   o.OpenDrawing(sFile,"");
	   for( n = 1;n <= v.GetUpperBound(0); n++) {
	      o.UpdateText("FARMINGTON HILLS, MI",v.GetValue(n,0).ToString());
	   }
	   o.SaveDrawing(sFile,GardeVel.DWGminer.SaveAutoCADversionType.dwgSaveAsDefault);
	   o.CloseDrawing();
	}
	/// <summary>
	/// Lists every layer, switches all layers off and saves, lists them again, switches them all on
	/// and saves, then lists them a third time, all within one open session.
	/// </summary>
	private void Button12_Click(System.Object sender, System.EventArgs e)
	{
	   object vResult = null;
	   sFile = path + "attext.dwg";
	   sMsg = o.OpenDrawing(sFile,"");
	   if (sMsg != "OK") {
	      MessageBox.Show("Unable to open drawing.","Drawing Error");
	      return ;
	   }
	   
	   o.CreateXML(path + "file.xml",Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(true),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false));
	   // An empty filter keeps every layer row, and column 0 of each row is the name passed to
	   // SetLayerState.
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgLayers,ref vResult,true,"",null,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   if (vResult == null) {
	      MessageBox.Show("Information not found.");
	      return ;
	   }
	   int n = 0;
	   int nc = 0;
	   string msg = null;
	   System.Array v = (System.Array)vResult;
	   foreach (object j in v) {
	      msg = msg + j + ", "; nc++;
	      if (nc == 3) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Values before update");
	   MessageBox.Show("Set all layers off");
	   for( n = 0;n <= v.GetUpperBound(0); n++) {
	      // dwgOnOff picks the on/off mode, so only visibility changes.
	      o.SetLayerState(v.GetValue(n,0).ToString(),DWGminer.LayerStateType.dwgOff,DWGminer.LayerModeType.dwgOnOff);
	   }
	   // Saves while the drawing stays open, so the next CreateXML exports the state just saved.
	   o.SaveDrawing(path + "attext.dwg",GardeVel.DWGminer.SaveAutoCADversionType.dwgSaveAsDefault);
	   o.CreateXML(path + "file.xml",Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(true),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false));
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgLayers,ref vResult,true,"",null,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   v = (System.Array)vResult;
	   msg = null;
	   nc = 0;
	   foreach (object j in v) {
	      msg = msg + j + ", "; nc++;
	      if (nc == 3) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Values after update");
	   MessageBox.Show("Set all layers on");
	   for( n = 0;n <= v.GetUpperBound(0); n++) {
	      o.SetLayerState(v.GetValue(n,0).ToString(),DWGminer.LayerStateType.dwgOn,DWGminer.LayerModeType.dwgOnOff);
	   }
	   o.SaveDrawing(path + "attext.dwg",GardeVel.DWGminer.SaveAutoCADversionType.dwgSaveAsDefault);
	   o.CreateXML(path + "file.xml",Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(true),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false),Convert.ToInt32(false));
	   // The last XML is written before the close, so the read that follows needs no open drawing.
	   o.CloseDrawing();
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgLayers,ref vResult,true,"",null,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   v = (System.Array)vResult;
	   msg = null;
	   nc = 0;
	   foreach (object j in v) {
	      msg = msg + j + ", "; nc++;
	      if (nc == 3) {
	         nc = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Values after update");
	}
	/// <summary>
	/// Exports attext.dwg as file.dxf, passing 16 and the 2004 format, then opens the result in
	/// Notepad.
	/// </summary>
	private void Button13_Click(System.Object sender, System.EventArgs e)
	{
	   sFile = path + "attext.dwg";
	   sMsg = o.OpenDrawing(sFile,"");
	   if (sMsg != "OK") {
	      MessageBox.Show("Unable to open drawing.","Drawing Error");
	      return ;
	   }
	   o.CreateDXF(path + "file.dxf",16,GardeVel.DWGminer.AutoCADversionType.dwgVersion2004);
	   o.CloseDrawing();
	   System.Diagnostics.Process.Start("notepad.exe",path + "file.dxf");
	}
	/// <summary>
	/// Builds one workbook from two drawings: all attributes of attext.dwg first, then chosen tags
	/// from attext2.dwg written below them in the same file.
	/// </summary>
	private void Button14_Click(System.Object sender, System.EventArgs e)
	{
	   MessageBox.Show("This demo extracts block attribute values from 2 drawings and creates an Excel workbook containing the information.");
	   object vResult = null; bool rdcl = false; int n = 0; int i = 0;
	   if (xlver == - 1) {
	      MessageBox.Show("Excel must be installed to perform this operation");
	   }
	   sFile = path + "attext.dwg";
	   sMsg = o.OpenDrawing(sFile,"");
	   if (sMsg != "OK") {
	      MessageBox.Show("Unable to open drawing.","Drawing Error");
	      return ;
	   }
	   // rdcl goes to both the extraction and the export, so the first workbook block is built
	   // with true in those places and the second with false.
	   rdcl = true;
	   n = 2; i = 0;
	   o.CreateBlockAttributeArray(ref vResult,GardeVel.DWGminer.DrawingSpaceType.dwgModel,"","","",GardeVel.DWGminer.DrawingFieldType.dwgDrawingFullName,rdcl,null);
	   o.CloseDrawing();
	   if (vResult == null) {
	      MessageBox.Show("Information not found.");
	      return ;
	   }
	   string xlfile = path + "new.xls";
	   if (xlver > 11) {
	      xlfile = xlfile + "x";
	   }
	   if (System.IO.File.Exists(xlfile)) {
	      System.IO.File.Delete(xlfile);
	   }
	   o.ArrayToExcel(((System.Array)vResult),1,1,"",false,xlfile,1,"","",true,false,true,rdcl,false,false,"Block Attribute Values",true);
	   System.Array v = (System.Array)vResult;
	   // Rows taken by the first block, e.g. upper bound 9 gives n = 10, so the second block
	   // starts at row 11.
	   n = v.GetUpperBound(0) + 1;
	   sFile = path + "attext2.dwg";
	   // attext2.dwg is copied from attext.dwg only once; later runs reuse the existing copy,
	   // along with any changes made to it.
	   if (!System.IO.File.Exists(sFile)) {
	      System.IO.File.Copy(path + "attext.dwg",sFile);
	   }
	   sMsg = o.OpenDrawing(sFile,"");
	   if (sMsg != "OK") {
	      MessageBox.Show("Unable to open drawing.","Drawing Error");
	      return ;
	   }
	   rdcl = false;
	   o.CreateBlockAttributeArray(ref vResult,GardeVel.DWGminer.DrawingSpaceType.dwgModel,"","","",GardeVel.DWGminer.DrawingFieldType.dwgDrawingFullName,rdcl,null);
	   string[] blks = new string[]{"TITLE_1","TITLE_2","CUSTOMER'S_NAME","RB"};
	   // Replaces the array from the call above with one limited to the four tags in blks, through
	   // the same ref variable.
	   o.CreateBlockAttributeArray(ref vResult,GardeVel.DWGminer.DrawingSpaceType.dwgModel,"","","",GardeVel.DWGminer.DrawingFieldType.dwgDrawingFullName,rdcl,blks);
	   o.CloseDrawing();
	   if (vResult == null) {
	      MessageBox.Show("Information not found.");
	      return ;
	   }
	   // Passes xlfile as an existing workbook to write into, starting at row n + 1, with an empty
	   // new-file name in the position where the first call gave xlfile.
	   o.ArrayToExcel(((System.Array)vResult),n + 1,1,xlfile,true,"",1,"","",rdcl,false,rdcl,rdcl,false,false,"",true);
	}
	/// <summary>
	/// Deletes every TITLE_1 attribute from a new copy of attext.dwg, so the source file stays
	/// unchanged, then lists the attributes before and after.
	/// </summary>
	private void Button15_Click(System.Object sender, System.EventArgs e)
	{
	   object vResult = null;
	   string[] flds = new string[]{"AttributeHandle","AttributeTag","AttributeValue"};
	   int n = 0; int i = 0;
	   string msg = null;
	   string s = null;
	   int j = 0;
	   // Removed first because File.Copy throws if the target already exists.
	   if (System.IO.File.Exists(path + "copy.dwg")) System.IO.File.Delete(path + "copy.dwg");
	   System.IO.File.Copy(path + "attext.dwg",path + "copy.dwg");
	   
	   sFile = path + "copy.dwg";
	   sMsg = o.OpenDrawing(sFile,"");
	   if (sMsg != "OK") {
	      MessageBox.Show("Unable to open drawing.","Drawing Error");
	      return ;
	   }
	   
	   o.CreateXML(path + "file.xml",1,0,0,0,0,0,0,0);
	   o.CloseDrawing();
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes,ref vResult,true,"LayerName LIKE 'x%'",flds,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   if (vResult == null) {
	      MessageBox.Show("Information not found.");
	      return ;
	   }
	   System.Array v = (System.Array)vResult;
	   foreach (object k in v) {
	      msg += k + ", "; i++;
	      if (i == 3) {
	         i = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Attributes before delete");
	   o.OpenDrawing(sFile,"");
	   n = 0;
	   for( n = 0;n <= v.GetUpperBound(0); n++) {
	      // Exact, case-sensitive match on the tag column; each match deletes the object whose
	      // handle is in column 0 and is counted in j.
	      if (v.GetValue(n,1).ToString() == "TITLE_1") {
	         o.DeleteObject(v.GetValue(n,0).ToString());
	         j++;
	      }
	   }
	   // Saving only copy.dwg, so the count shown next refers to deletions in the copy.
	   o.SaveDrawing(sFile,GardeVel.DWGminer.SaveAutoCADversionType.dwgSaveAsDefault);
	   MessageBox.Show(j + " attributes with tag = 'TITLE_1' have been deleted.");
	   o.OpenDrawing(sFile,"");
	   o.CreateXML(path + "file.xml",1,0,0,0,0,0,0,0);
	   o.XMLfileToArray(path + "file.xml",GardeVel.DWGminer.ChapterType.dwgBlocksAndAttributes,ref vResult,true,"LayerName LIKE 'x%'",flds,GardeVel.DWGminer.DrawingFieldType.dwgNone);
	   o.CloseDrawing();
	   v = (System.Array)vResult;
	   msg = null;
	   i = 0;
	   foreach (object k in v) {
	      msg += k + ", "; i++;
	      if (i == 3) {
	         i = 0;
	         msg += "\n";
	      }
	   }
	   MessageBox.Show(msg,"Attributes after delete");
	}
	/// <summary>
	/// Opens a fixed web address with the default browser.
	/// </summary>
	private void button16_Click(object sender, EventArgs e)
	{
		System.Diagnostics.Process.Start("https://www.regnow.com/softsell/nph-softsell.cgi?item=4459-62");
	}
}

}
