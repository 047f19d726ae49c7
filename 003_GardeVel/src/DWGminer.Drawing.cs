using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using System.Xml;
using Microsoft.VisualBasic.CompilerServices;

namespace GardeVel
{
    public sealed partial class DWGminer
    {
        /// <summary>
        /// Each chapter's fields, in the order CreateXML writes them, by ChapterType value.
        /// </summary>
        private static readonly string[][] ChapterFields =
        {
            new string[0],
            new[] { "Drawing", "Name", "Display", "Frozen" },
            new[] { "Drawing", "Handle", "Name", "Entities" },
            new[] { "Drawing", "Handle", "Name", "Layout", "LayerName", "Color", "Linetype", "InsertionX", "InsertionY", "InsertionZ", "ScaleX", "ScaleY", "ScaleZ", "Rotation", "AttributeHandle", "AttributeTag", "AttributeHeight", "AttributeValue" },
            new[] { "Drawing", "Handle", "Layout", "LayerName", "ImageFile" },
            new[] { "Drawing", "Handle", "Name", "Path" },
            new[] { "Drawing", "Handle", "Name", "TabOrder" },
            new[] { "Drawing", "Block", "Handle", "Tag", "Prompt", "Value", "LayerName" },
            new[] { "Drawing", "Handle", "Block", "Layout", "LayerName", "Value", "Height" },
            new[] { "Drawing", "Handle", "Block", "Layout", "LayerName", "Value", "Height" }
        };

        /// <summary>
        /// The full path of the open drawing, which every row's Drawing field holds.
        /// </summary>
        private string drawingFile;

        public string OpenDrawing(string drawing, string password = "")
        {
            return Attempt(() =>
            {
                string fullPath = Path.GetFullPath(drawing);
                Late(this.drawingComponent, "Open", fullPath, password);
                this.drawingFile = fullPath;
            });
        }

        public string CloseDrawing()
        {
            return Attempt(() =>
            {
                Late(this.drawingComponent, "Close");
                this.drawingFile = null;
            });
        }

        /// <summary>
        /// dwgSaveAsDefault (-1) keeps the drawing's own format version.
        /// </summary>
        public string SaveDrawing(string drawing, SaveAutoCADversionType version = SaveAutoCADversionType.dwgSaveAsDefault)
        {
            return Attempt(() => Late(this.drawingComponent, "SaveAs", drawing, (int)version));
        }

        public string CreateDXF(string dxfFile, int precision, AutoCADversionType version)
        {
            return Attempt(() => Late(this.drawingComponent, "DxfOut", dxfFile, precision, (int)version));
        }

        /// <summary>
        /// Writes one chapter for each non-zero flag, in the flags' order; text writes both the Text
        /// and the MultiLineText chapter.
        /// </summary>
        public string CreateXML(string xmlFile, int blocksAndAttributes = 1, int blocks = 0, int attributeDefs = 0, int layers = 0, int layouts = 0, int images = 0, int externalRefs = 0, int text = 0)
        {
            int[] flags = { blocksAndAttributes, blocks, attributeDefs, layers, layouts, images, externalRefs, text, text };
            ChapterType[] chapters = { ChapterType.dwgBlocksAndAttributes, ChapterType.dwgBlocks, ChapterType.dwgAttributeDefs, ChapterType.dwgLayers, ChapterType.dwgLayouts, ChapterType.dwgImages, ChapterType.dwgExternalRefs, ChapterType.dwgText, ChapterType.dwgMultiLineText };
            return Attempt(() =>
            {
                using (XmlWriter writer = XmlWriter.Create(xmlFile, new XmlWriterSettings { Indent = true }))
                {
                    writer.WriteStartElement("DWGminer");
                    for (int i = 0; i < chapters.Length; i++)
                    {
                        if (flags[i] == 0)
                        {
                            continue;
                        }
                        DataTable table = this.ChapterTable(chapters[i]);
                        writer.WriteStartElement(table.TableName);
                        foreach (DataRow row in table.Rows)
                        {
                            writer.WriteStartElement("Row");
                            foreach (DataColumn column in table.Columns)
                            {
                                writer.WriteElementString(column.ColumnName, Convert.ToString(row[column]));
                            }
                            writer.WriteEndElement();
                        }
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }
            });
        }

        /// <summary>
        /// Attribute extraction: one row per block reference in the space whose name, layer and layout
        /// match the filters ("" matches all), with the drawing column that fieldType asks for, then a
        /// column per attribute tag (only the tags given, in their order, where tags is set), and a
        /// heading row of column names first when heading is set. Returns the count of references.
        /// </summary>
        public int CreateBlockAttributeArray(ref object data, DrawingSpaceType space = DrawingSpaceType.dwgModel, string blockName = "", string layerName = "", string layoutName = "", DrawingFieldType fieldType = DrawingFieldType.dwgNone, bool heading = false, object tags = null)
        {
            data = null;
            List<string> columns = tags == null ? new List<string>() : NameList(tags);
            List<Dictionary<string, string>> references = new List<Dictionary<string, string>>();
            string lastHandle = null;
            // The chapter holds a row per attribute, and the rows of one reference follow each other.
            foreach (DataRow row in this.SelectRows(ChapterType.dwgBlocksAndAttributes, ""))
            {
                string layout = Convert.ToString(row["Layout"]);
                bool model = string.Equals(layout, "Model", StringComparison.OrdinalIgnoreCase);
                if (layout == "" || (space == DrawingSpaceType.dwgModel && !model) || (space == DrawingSpaceType.dwgPaper && model)
                    || !Matches(blockName, row["Name"]) || !Matches(layerName, row["LayerName"]) || !Matches(layoutName, layout))
                {
                    continue;
                }
                if (!Equals(row["Handle"], lastHandle))
                {
                    references.Add(new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase));
                    lastHandle = Convert.ToString(row["Handle"]);
                }
                string tag = Convert.ToString(row["AttributeTag"]);
                if (tag == "")
                {
                    continue;
                }
                if (tags == null && !columns.Contains(tag))
                {
                    columns.Add(tag);
                }
                references[references.Count - 1][tag] = Convert.ToString(row["AttributeValue"]);
            }
            if (references.Count == 0)
            {
                return 0;
            }
            int first = heading ? 1 : 0;
            int offset = fieldType == DrawingFieldType.dwgNone ? 0 : 1;
            object[,] array = new object[references.Count + first, columns.Count + offset];
            for (int column = 0; column < columns.Count; column++)
            {
                if (heading)
                {
                    array[0, column + offset] = columns[column];
                }
                for (int row = 0; row < references.Count; row++)
                {
                    string value;
                    references[row].TryGetValue(columns[column], out value);
                    array[row + first, column + offset] = value ?? "";
                }
            }
            if (offset == 1)
            {
                for (int row = 0; row < references.Count + first; row++)
                {
                    array[row, 0] = heading && row == 0 ? "Drawing" : DrawingName(this.drawingFile, fieldType);
                }
            }
            data = array;
            return references.Count;
        }

        public string UpdateBlockAttribute(string value, string handle)
        {
            return Attempt(() => LateSet(Late(this.drawingComponent, "HandleToObject", handle), "TextString", value));
        }

        /// <summary>
        /// Texts and attributes both hold their value in TextString.
        /// </summary>
        public string UpdateText(string text, string handle)
        {
            return this.UpdateBlockAttribute(text, handle);
        }

        public string DeleteObject(string handle)
        {
            return Attempt(() => Late(Late(this.drawingComponent, "HandleToObject", handle), "Delete"));
        }

        /// <summary>
        /// dwgOnOff turns the layer on or off; dwgThaw thaws it (dwgOn) or freezes it (dwgOff).
        /// </summary>
        public string SetLayerState(string layer, LayerStateType state, LayerModeType mode = LayerModeType.dwgOnOff)
        {
            return Attempt(() =>
            {
                object item = NewLateBinding.LateIndexGet(Late(this.drawingComponent, "Layers"), new object[] { layer }, null);
                if (mode == LayerModeType.dwgOnOff)
                {
                    LateSet(item, "LayerOn", state == LayerStateType.dwgOn);
                }
                else
                {
                    LateSet(item, "Freeze", state == LayerStateType.dwgOff);
                }
            });
        }

        /// <summary>
        /// Matches find against each attribute's tag (findInTags) or value, over the attributes that
        /// pass the filter and the tags (null: all). The value is set to replace (replaceEntireValue),
        /// or each occurrence of find in it is replaced. Returns the count changed.
        /// </summary>
        public int FindAndReplaceBlockAttributes(string find, string replace, bool findInTags, bool entireMatch, bool replaceEntireValue, bool matchCase, string filter, object tags)
        {
            Regex match = FindPattern(find, matchCase, entireMatch, false);
            Regex occurrence = FindPattern(find, matchCase, false, false);
            List<string> wanted = tags == null ? null : NameList(tags);
            int count = 0;
            foreach (DataRow row in this.SelectRows(ChapterType.dwgBlocksAndAttributes, filter))
            {
                string tag = Convert.ToString(row["AttributeTag"]);
                string value = Convert.ToString(row["AttributeValue"]);
                if (tag != "" && Listed(wanted, tag) && match.IsMatch(findInTags ? tag : value))
                {
                    count += this.ReplaceText(row["AttributeHandle"], value, occurrence, replace, replaceEntireValue);
                }
            }
            return count;
        }

        /// <summary>
        /// The same for the values of TEXT (dwgSingleLine) or MTEXT (dwgMultipleLine) entities, with
        /// the filter over the Text chapter's fields. Returns the count changed.
        /// </summary>
        public int FindAndReplaceText(string find, string replace, TextType textType = TextType.dwgSingleLine, bool matchCase = false, bool replaceEntireText = false, bool wholeWord = false, string filter = "")
        {
            Regex match = FindPattern(find, matchCase, false, wholeWord);
            int count = 0;
            foreach (DataRow row in this.SelectRows(textType == TextType.dwgSingleLine ? ChapterType.dwgText : ChapterType.dwgMultiLineText, filter))
            {
                string value = Convert.ToString(row["Value"]);
                if (match.IsMatch(value))
                {
                    count += this.ReplaceText(row["Handle"], value, match, replace, replaceEntireText);
                }
            }
            return count;
        }

        /// <summary>
        /// Sets the text of the object with the handle to replace, or to value with each match of the
        /// pattern replaced. Returns 1 when it was set, else 0.
        /// </summary>
        private int ReplaceText(object handle, string value, Regex pattern, string replace, bool replaceEntireValue)
        {
            string text = replaceEntireValue ? replace : pattern.Replace(value, found => replace);
            return this.UpdateBlockAttribute(text, Conversions.ToString(handle)) == "OK" ? 1 : 0;
        }

        private static Regex FindPattern(string find, bool matchCase, bool entireMatch, bool wholeWord)
        {
            string pattern = Regex.Escape(find);
            if (wholeWord)
            {
                pattern = @"\b" + pattern + @"\b";
            }
            if (entireMatch)
            {
                pattern = "^" + pattern + @"\z";
            }
            return new Regex(pattern, matchCase ? RegexOptions.None : RegexOptions.IgnoreCase);
        }

        /// <summary>
        /// The open drawing's rows of a chapter that pass the filter (the readers' syntax, "" for all);
        /// none when the drawing can't be read.
        /// </summary>
        private DataRow[] SelectRows(ChapterType chapter, string filter)
        {
            try
            {
                return this.ChapterTable(chapter).Select(filter);
            }
            catch (Exception)
            {
                return new DataRow[0];
            }
        }

        /// <summary>
        /// Reads one chapter of the open drawing into a table named after it, with the chapter's
        /// fields as columns in their order.
        /// </summary>
        private DataTable ChapterTable(ChapterType chapter)
        {
            DataTable table = new DataTable(ChapterName(chapter));
            foreach (string field in ChapterFields[(int)chapter])
            {
                table.Columns.Add(field);
            }
            switch (chapter)
            {
                case ChapterType.dwgLayers:
                    foreach (object layer in (IEnumerable)Late(this.drawingComponent, "Layers"))
                    {
                        table.Rows.Add(this.drawingFile, Late(layer, "Name"), Conversions.ToBoolean(Late(layer, "LayerOn")) ? "On" : "Off", Conversions.ToBoolean(Late(layer, "Freeze")) ? "Yes" : "No");
                    }
                    break;
                case ChapterType.dwgLayouts:
                    foreach (object layout in (IEnumerable)Late(this.drawingComponent, "Layouts"))
                    {
                        table.Rows.Add(this.drawingFile, Late(layout, "Handle"), Late(layout, "Name"), Late(layout, "TabOrder"));
                    }
                    break;
                case ChapterType.dwgBlocks:
                    foreach (object block in (IEnumerable)Late(this.drawingComponent, "Blocks"))
                    {
                        if (IsBlockDefinition(block))
                        {
                            table.Rows.Add(this.drawingFile, Late(block, "Handle"), Late(block, "Name"), Late(block, "Count"));
                        }
                    }
                    break;
                case ChapterType.dwgExternalRefs:
                    foreach (object block in (IEnumerable)Late(this.drawingComponent, "Blocks"))
                    {
                        if (Conversions.ToBoolean(Late(block, "IsXRef")))
                        {
                            table.Rows.Add(this.drawingFile, Late(block, "Handle"), Late(block, "Name"), Late(block, "Path"));
                        }
                    }
                    break;
                default:
                    // Model and paper space through each layout's block, then the block definitions,
                    // whose entities lie in no layout.
                    List<object[]> owners = new List<object[]>();
                    foreach (object layout in (IEnumerable)Late(this.drawingComponent, "Layouts"))
                    {
                        owners.Add(new object[] { Late(layout, "Block"), Late(layout, "Name") });
                    }
                    foreach (object block in (IEnumerable)Late(this.drawingComponent, "Blocks"))
                    {
                        if (IsBlockDefinition(block))
                        {
                            owners.Add(new object[] { block, "" });
                        }
                    }
                    foreach (object[] owner in owners)
                    {
                        string blockName = Conversions.ToString(Late(owner[0], "Name"));
                        foreach (object entity in (IEnumerable)owner[0])
                        {
                            this.AddEntityRows(table, chapter, blockName, Conversions.ToString(owner[1]), entity);
                        }
                    }
                    break;
            }
            return table;
        }

        /// <summary>
        /// Adds the rows an entity gives to an entity chapter: a block reference one per attribute (one
        /// with empty attribute fields when it has none); an attribute definition, image, text or
        /// multi-line text one, each to its own chapter.
        /// </summary>
        private void AddEntityRows(DataTable table, ChapterType chapter, string blockName, string layoutName, object entity)
        {
            string kind = Conversions.ToString(Late(entity, "ObjectName"));
            if (chapter == ChapterType.dwgBlocksAndAttributes && kind == "AcDbBlockReference")
            {
                Array point = (Array)Late(entity, "InsertionPoint");
                object[] row = { this.drawingFile, Late(entity, "Handle"), Late(entity, "Name"), layoutName, Late(entity, "Layer"), Late(entity, "Color"), Late(entity, "Linetype"), point.GetValue(0), point.GetValue(1), point.GetValue(2), Late(entity, "XScaleFactor"), Late(entity, "YScaleFactor"), Late(entity, "ZScaleFactor"), Late(entity, "Rotation"), "", "", "", "" };
                Array attributes = Conversions.ToBoolean(Late(entity, "HasAttributes")) ? (Array)Late(entity, "GetAttributes") : new object[0];
                if (attributes.Length == 0)
                {
                    table.Rows.Add(row);
                }
                foreach (object attribute in attributes)
                {
                    row[14] = Late(attribute, "Handle");
                    row[15] = Late(attribute, "TagString");
                    row[16] = Late(attribute, "Height");
                    row[17] = Late(attribute, "TextString");
                    table.Rows.Add(row);
                }
            }
            else if (chapter == ChapterType.dwgAttributeDefs && kind == "AcDbAttributeDefinition")
            {
                table.Rows.Add(this.drawingFile, blockName, Late(entity, "Handle"), Late(entity, "TagString"), Late(entity, "PromptString"), Late(entity, "TextString"), Late(entity, "Layer"));
            }
            else if (chapter == ChapterType.dwgImages && kind == "AcDbRasterImage")
            {
                table.Rows.Add(this.drawingFile, Late(entity, "Handle"), layoutName, Late(entity, "Layer"), Late(entity, "ImageFile"));
            }
            else if ((chapter == ChapterType.dwgText && kind == "AcDbText") || (chapter == ChapterType.dwgMultiLineText && kind == "AcDbMText"))
            {
                table.Rows.Add(this.drawingFile, Late(entity, "Handle"), blockName, layoutName, Late(entity, "Layer"), Late(entity, "TextString"), Late(entity, "Height"));
            }
        }

        /// <summary>
        /// The name of a chapter's element in the XML: its ChapterType member less "dwg".
        /// </summary>
        private static string ChapterName(ChapterType chapter)
        {
            return chapter.ToString().Substring(3);
        }

        /// <summary>
        /// A block definition is a block that is neither a layout nor an external reference.
        /// </summary>
        private static bool IsBlockDefinition(object block)
        {
            return !Conversions.ToBoolean(Late(block, "IsLayout")) && !Conversions.ToBoolean(Late(block, "IsXRef"));
        }

        /// <summary>
        /// The drawing column in the form that fieldType asks for: the file name, or the full path,
        /// with a mapped network drive turned into its share for the two UNC forms.
        /// </summary>
        private static string DrawingName(string fullPath, DrawingFieldType fieldType)
        {
            if (fieldType == DrawingFieldType.dwgDrawingName)
            {
                return Path.GetFileName(fullPath);
            }
            if (fieldType < DrawingFieldType.dwgUNCDrawingFullName || fullPath.Length < 2 || fullPath[1] != ':')
            {
                return fullPath;
            }
            string drive = fullPath.Substring(0, 2);
            string root = drive + "\\";
            string share = new string('\0', PathBufferSize);
            int length = PathBufferSize;
            // Drive type 4 is a remote drive; WNetGetConnection returns 0 when it has found the share.
            if (GetDriveType(ref root) != 4 || WNetGetConnection(ref drive, ref share, ref length) != 0)
            {
                return fullPath;
            }
            return share.Substring(0, share.IndexOf('\0')) + fullPath.Substring(2);
        }

        /// <summary>
        /// "" matches every value; otherwise the value must equal the filter, ignoring case.
        /// </summary>
        private static bool Matches(string filter, object value)
        {
            return string.IsNullOrEmpty(filter) || string.Equals(filter, Conversions.ToString(value), StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Whether name is in names, ignoring case; null names hold every name.
        /// </summary>
        private static bool Listed(List<string> names, string name)
        {
            return names == null || names.Exists(item => string.Equals(item, name, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>
        /// The names in a single string or in an array of names.
        /// </summary>
        private static List<string> NameList(object names)
        {
            List<string> list = new List<string>();
            foreach (object name in names is string ? new object[] { names } : (IEnumerable)names)
            {
                list.Add(Conversions.ToString(name));
            }
            return list;
        }

        /// <summary>
        /// Runs a job: "OK" when it succeeds, else the error's message.
        /// </summary>
        private static string Attempt(Action job)
        {
            try
            {
                job();
                return "OK";
            }
            catch (Exception exception)
            {
                return exception.Message;
            }
        }

        /// <summary>
        /// Gets a property of a late-bound object, or calls one of its methods.
        /// </summary>
        private static object Late(object instance, string member, params object[] arguments)
        {
            return NewLateBinding.LateGet(instance, null, member, arguments, null, null, null);
        }

        private static void LateSet(object instance, string member, object value)
        {
            NewLateBinding.LateSet(instance, null, member, new object[] { value }, null, null);
        }
    }
}
