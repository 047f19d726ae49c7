using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace GardeVel
{
    public sealed partial class DWGminer
    {
        /// <summary>
        /// Reads a chapter of an XML file that CreateXML wrote into a 2-D array: the rows that pass the
        /// filter (ADO filter syntax, "" for all), a heading row of field names first when heading is
        /// set, and the chapter's fields in their order: the Drawing field in the form that fieldType
        /// asks for (dwgNone drops it), the others where fields names them (null: all). Returns the
        /// row count; nothing found leaves data null.
        /// </summary>
        public int XMLfileToArray(string xmlFile, ChapterType chapter, ref object data, bool heading, string filter = "", object fields = null, DrawingFieldType fieldType = DrawingFieldType.dwgNone)
        {
            data = null;
            try
            {
                // The XML data source provider makes each element with children a chapter column: the
                // document holds the chapters, a chapter its Row elements, and each row its fields.
                object document = Interaction.CreateObject("ADODB.Recordset", "");
                Late(document, "Open", xmlFile, "Provider=MSDAOSP;Data Source=MSXML2.DSOControl");
                object rows = ChapterColumn(ChapterColumn(document, ChapterName(chapter)), "Row");
                if (!string.IsNullOrEmpty(filter))
                {
                    LateSet(rows, "Filter", filter);
                }
                int count = Conversions.ToInteger(Late(rows, "RecordCount"));
                List<string> wanted = fields == null ? null : NameList(fields);
                List<string> kept = new List<string>();
                foreach (string field in ChapterFields[(int)chapter])
                {
                    if (field == "Drawing" ? fieldType != DrawingFieldType.dwgNone : Listed(wanted, field))
                    {
                        kept.Add(field);
                    }
                }
                if (count > 0)
                {
                    int first = heading ? 1 : 0;
                    object grid = new object[count + first, kept.Count];
                    int gridRow = 0;
                    Late(rows, "MoveFirst");
                    this.CopyRecordsetToArray(rows, 0, heading, ref grid, kept.ToArray(), ref gridRow);
                    if (fieldType != DrawingFieldType.dwgNone)
                    {
                        object[,] array = (object[,])grid;
                        for (int row = first; row < count + first; row++)
                        {
                            array[row, 0] = DrawingName(Convert.ToString(array[row, 0]), fieldType);
                        }
                    }
                    data = grid;
                }
                Late(document, "Close");
                return count;
            }
            catch (Exception)
            {
                data = null;
                return 0;
            }
        }

        /// <summary>
        /// The recordset that a chapter column of the current record holds.
        /// </summary>
        private static object ChapterColumn(object recordset, string name)
        {
            return Late(Late(Late(recordset, "Fields"), "Item", name), "Value");
        }

        /// <summary>
        /// Writes a chapter's rows as one plain table, with its schema, that DataSet.ReadXml reads;
        /// the columns stand where XMLfileToArray puts them. Returns the row count.
        /// </summary>
        public int FlattenXMLfile(string xmlFile, string flatFile, ChapterType chapter, DrawingFieldType fieldType = DrawingFieldType.dwgNone)
        {
            object data = null;
            int count = this.XMLfileToArray(xmlFile, chapter, ref data, true, "", null, fieldType);
            if (data == null)
            {
                return 0;
            }
            object[,] array = (object[,])data;
            DataSet set = new DataSet(ChapterName(chapter));
            DataTable table = set.Tables.Add("Row");
            for (int column = 0; column < array.GetLength(1); column++)
            {
                table.Columns.Add(Convert.ToString(array[0, column]));
            }
            for (int row = 1; row < array.GetLength(0); row++)
            {
                DataRow values = table.NewRow();
                for (int column = 0; column < array.GetLength(1); column++)
                {
                    values[column] = Convert.ToString(array[row, column]);
                }
                table.Rows.Add(values);
            }
            try
            {
                set.WriteXml(flatFile, XmlWriteMode.WriteSchema);
                return count;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        /// <summary>
        /// Loads a flat file into a DataSet and shows its first table in the grid, filtered and
        /// sorted. Returns the DataSet, or null when the file can't be read.
        /// </summary>
        public object XMLFileToDataGrid(string flatFile, DataGrid grid, string filter = "", string sort = "")
        {
            try
            {
                DataSet set = new DataSet();
                set.ReadXml(flatFile);
                DataView view = set.Tables[0].DefaultView;
                view.RowFilter = filter;
                view.Sort = sort;
                grid.DataSource = view;
                return set;
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Writes the array into a worksheet from the start cell through Excel automation: in a new
        /// workbook, or in openWorkbook when one is named. Saves to saveAs, or saves the opened
        /// workbook when saveOpenedWorkbook is set. Returns 1 on success, else 0.
        /// </summary>
        public int ArrayToExcel(Array data, int startRow, int startColumn, string openWorkbook, bool saveOpenedWorkbook, string saveAs, int worksheet, string openPassword, string savePassword, bool autoFitColumns, bool visible, bool clearWorksheet, bool boldFirstRow, bool autoFilter, bool freezeFirstRow, string worksheetName, bool quitExcel)
        {
            try
            {
                object excel = Interaction.CreateObject("Excel.Application", "");
                LateSet(excel, "Visible", visible);
                object workbooks = Late(excel, "Workbooks");
                object workbook = string.IsNullOrEmpty(openWorkbook) ? Late(workbooks, "Add") : Late(workbooks, "Open", openWorkbook, Missing.Value, Missing.Value, Missing.Value, openPassword);
                object sheet = Late(Late(workbook, "Worksheets"), "Item", worksheet);
                if (!string.IsNullOrEmpty(worksheetName))
                {
                    LateSet(sheet, "Name", worksheetName);
                }
                if (clearWorksheet)
                {
                    Late(Late(sheet, "Cells"), "Clear");
                }
                int lastColumn = startColumn + data.GetLength(1) - 1;
                object range = ExcelRange(sheet, startRow, startColumn, startRow + data.GetLength(0) - 1, lastColumn);
                LateSet(range, "Value", data);
                if (boldFirstRow)
                {
                    LateSet(Late(ExcelRange(sheet, startRow, startColumn, startRow, lastColumn), "Font"), "Bold", true);
                }
                if (autoFilter)
                {
                    Late(range, "AutoFilter");
                }
                if (autoFitColumns)
                {
                    Late(Late(range, "Columns"), "AutoFit");
                }
                if (freezeFirstRow)
                {
                    Late(sheet, "Activate");
                    object window = Late(excel, "ActiveWindow");
                    LateSet(window, "SplitRow", startRow);
                    LateSet(window, "FreezePanes", true);
                }
                if (!string.IsNullOrEmpty(saveAs))
                {
                    Late(workbook, "SaveAs", saveAs, Missing.Value, savePassword);
                }
                else if (saveOpenedWorkbook)
                {
                    Late(workbook, "Save");
                }
                if (quitExcel)
                {
                    Late(workbook, "Close", false);
                    Late(excel, "Quit");
                }
                return 1;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        private static object ExcelRange(object sheet, int top, int left, int bottom, int right)
        {
            object cells = Late(sheet, "Cells");
            return Late(sheet, "Range", Late(cells, "Item", top, left), Late(cells, "Item", bottom, right));
        }

        /// <summary>
        /// Builds an HTML table of a 2-D array, a row per array row (per array column when transposed);
        /// with headingRow, the array's first row becomes heading cells. Returns 1 on success, else 0.
        /// </summary>
        public int ArrayToHTMLTable(object data, ref string table, TableAlignType tableAlign, string tableBackgroundImage, string tableBackgroundColor, int border, string borderColor, int cellPadding, int cellSpacing, int widthPercent, TableAlignType cellAlign, bool noWrap, bool headingRow, bool transpose, int fontSize, bool boldText)
        {
            Array array = data as Array;
            if (array == null || array.Rank != 2)
            {
                return 0;
            }
            StringBuilder html = new StringBuilder();
            html.Append("<TABLE ALIGN='" + tableAlign.ToString().Substring(3).ToLower() + "'" + HtmlAttribute("BACKGROUND", tableBackgroundImage) + HtmlAttribute("BGCOLOR", tableBackgroundColor));
            html.Append(" BORDER='" + border + "'" + HtmlAttribute("BORDERCOLOR", borderColor) + " CELLPADDING='" + cellPadding + "' CELLSPACING='" + cellSpacing + "' WIDTH='" + widthPercent + "%' STYLE='font-size:" + fontSize + "pt'>\r\n");
            string cellStart = " ALIGN='" + cellAlign.ToString().Substring(3).ToLower() + "'" + (noWrap ? " NOWRAP>" : ">") + (boldText ? "<B>" : "");
            for (int row = 0; row < array.GetLength(transpose ? 1 : 0); row++)
            {
                html.Append("<TR>");
                for (int column = 0; column < array.GetLength(transpose ? 0 : 1); column++)
                {
                    string cell = headingRow && (transpose ? column : row) == 0 ? "TH" : "TD";
                    string text = WebUtility.HtmlEncode(Convert.ToString(transpose ? array.GetValue(column, row) : array.GetValue(row, column)));
                    html.Append("<" + cell + cellStart + (text == "" ? "&nbsp;" : text) + (boldText ? "</B>" : "") + "</" + cell + ">");
                }
                html.Append("</TR>\r\n");
            }
            table = html.Append("</TABLE>").ToString();
            return 1;
        }

        /// <summary>
        /// Writes an HTML page with the title, the heading and the table that ArrayToHTMLTable builds.
        /// Returns 1 on success, else 0.
        /// </summary>
        public int ArrayToHTMLFile(Array data, string htmlFile, string title, string heading, string backgroundImage, string backgroundColor, TableAlignType tableAlign, string tableBackgroundImage, string tableBackgroundColor, int border, string borderColor, int cellPadding, int cellSpacing, int widthPercent, TableAlignType cellAlign, bool noWrap, bool headingRow, bool transpose, int fontSize, bool boldText)
        {
            string table = null;
            if (this.ArrayToHTMLTable(data, ref table, tableAlign, tableBackgroundImage, tableBackgroundColor, border, borderColor, cellPadding, cellSpacing, widthPercent, cellAlign, noWrap, headingRow, transpose, fontSize, boldText) == 0)
            {
                return 0;
            }
            try
            {
                File.WriteAllText(htmlFile, "<HTML>\r\n<HEAD><TITLE>" + WebUtility.HtmlEncode(title) + "</TITLE></HEAD>\r\n<BODY" + HtmlAttribute("BACKGROUND", backgroundImage) + HtmlAttribute("BGCOLOR", backgroundColor) + ">\r\n<H1>" + WebUtility.HtmlEncode(heading) + "</H1>\r\n" + table + "\r\n</BODY>\r\n</HTML>\r\n");
                return 1;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        /// <summary>
        /// An HTML attribute, or nothing when its value is empty.
        /// </summary>
        private static string HtmlAttribute(string name, string value)
        {
            return string.IsNullOrEmpty(value) ? "" : " " + name + "='" + WebUtility.HtmlEncode(value) + "'";
        }

        /// <summary>
        /// Writes a line per array row, its values joined by the separator, each in double quotes
        /// (inner quotes doubled) when quoteValues is set. Returns 1 on success, else 0.
        /// </summary>
        public int ArrayToTextFile(Array data, string textFile, string separator, bool quoteValues, bool append)
        {
            try
            {
                using (StreamWriter writer = new StreamWriter(textFile, append))
                {
                    for (int row = 0; row < data.GetLength(0); row++)
                    {
                        string[] values = new string[data.GetLength(1)];
                        for (int column = 0; column < values.Length; column++)
                        {
                            values[column] = Convert.ToString(data.GetValue(row, column));
                            if (quoteValues)
                            {
                                values[column] = "\"" + values[column].Replace("\"", "\"\"") + "\"";
                            }
                        }
                        writer.WriteLine(string.Join(separator, values));
                    }
                }
                return 1;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        /// <summary>
        /// Adds an item per array row to the list view, the first column as its text and the rest as
        /// subitems, after adding columnHeaders as columns (null: the list keeps its own). Returns 1
        /// on success, else 0.
        /// </summary>
        public int ArrayToListView(object data, ListView listView, object columnHeaders)
        {
            Array array = data as Array;
            if (array == null || array.Rank != 2)
            {
                return 0;
            }
            if (columnHeaders != null)
            {
                foreach (string header in NameList(columnHeaders))
                {
                    listView.Columns.Add(header);
                }
            }
            for (int row = 0; row < array.GetLength(0); row++)
            {
                ListViewItem item = new ListViewItem(Convert.ToString(array.GetValue(row, 0)));
                for (int column = 1; column < array.GetLength(1); column++)
                {
                    item.SubItems.Add(Convert.ToString(array.GetValue(row, column)));
                }
                listView.Items.Add(item);
            }
            return 1;
        }
    }
}
