/*
 * Defines the public option enums for DWGminer and sets up a late-bound drawing component when an
 * instance is created. The constructor checks that a DLL exists in the system directory, creates a
 * COM object and makes one call on it. It then keeps a use counter in a file under local
 * application data and refuses construction once the stored count passes 100. The static
 * constructor compares a value derived from the assembly's public key token and deliberately
 * crashes type initialization when it differs. Private helpers find a shell special folder, delete
 * matching files in the cookies folder, and copy a possibly nested recordset into a caller-sized
 * 2-D grid.
 */
using System;
using System.Collections;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic.CompilerServices;

namespace GardeVel
{
    public sealed partial class DWGminer
    {
        public enum SortOrderType
        {
            dwgAscending = 0,
            dwgDescending = 1
        }
        /// <summary>
        /// dwgSaveAsDefault is -1 so that it cannot equal any of the year or release numbers used
        /// by the other members.
        /// </summary>
        public enum SaveAutoCADversionType
        {
            dwgSaveAsDefault = -1,
            dwgSaveAsVersion2007 = 2007,
            dwgSaveAsVersion2004 = 2004,
            dwgSaveAsVersion2002 = 2000,
            dwgSaveAsVersion2000 = 2000,
            dwgSaveAsVersion2000i = 2000,
            dwgSaveAsRel14 = 14,
            dwgSaveAsRel12 = 12
        }
        public enum OrientationType
        {
            dwgPortrait = 0,
            dwgLandscape = 1
        }
        public enum LayerStateType
        {
            dwgOn = 1,
            dwgOff = 2
        }
        public enum LayerModeType
        {
            dwgOnOff = 1,
            dwgThaw = 2
        }
        public enum ChapterType
        {
            dwgDrawingInfo = 0,
            dwgLayers = 1,
            dwgBlocks = 2,
            dwgBlocksAndAttributes = 3,
            dwgImages = 4,
            dwgExternalRefs = 5,
            dwgLayouts = 6,
            dwgAttributeDefs = 7,
            dwgText = 8,
            dwgMultiLineText = 9
        }
        public enum DrawingFieldType
        {
            dwgNone = 0,
            dwgDrawingName = 1,
            dwgDrawingFullName = 2,
            dwgPathAndDrawing = 3,
            dwgUNCDrawingFullName = 4,
            dwgUNCPathAndDrawing = 5
        }
        public enum TableAlignType
        {
            dwgLeft = 0,
            dwgCenter = 1,
            dwgRight = 2
        }
        public enum AutoCADversionType
        {
            dwgVersion2007 = 2007,
            dwgVersion2004 = 2004,
            dwgVersion2002 = 2000,
            dwgVersion2000 = 2000,
            dwgRel14 = 14,
            dwgRel12 = 12,
            dwgRel11 = 11,
            dwgRel10 = 10
        }
        public enum DisplayType
        {
            dwgNormal = 0,
            dwgTranspose = 1
        }
        public enum DrawingSpaceType
        {
            dwgBoth = 0,
            dwgPaper = 1,
            dwgModel = 2
        }
        public enum TextType
        {
            dwgSingleLine = 0,
            dwgMultipleLine = 1
        }

        private const long ReservedA01 = 5L;
        private const long ReservedA02 = 85L;
        private const long ReservedA03 = 1200L;
        private const long ReservedA04 = 67L;
        private const long ReservedA05 = 86L;
        private const long ReservedA06 = 487L;
        private const int ReservedA07 = 87;
        private const int ReservedA08 = 234;
        private const long ReservedA09 = 59L;
        private const long ReservedA10 = 2250L;
        private const long ReservedA11 = 50L;
        private const long ReservedA12 = 2401L;
        private const int ReservedA13 = 8;
        private const int ReservedA14 = 0;
        /// <summary>
        /// Late-bound object created in the constructor; stays null when the DLL check or
        /// CreateObject fails.
        /// </summary>
        private object drawingComponent;
        private string currentText;
        private bool optionFlag;
        private int stateW;
        private bool stateFlag;
        private const long ReservedB01 = 5L;
        private const long ReservedB02 = 85L;
        private const long ReservedB03 = 1200L;
        private const long ReservedB04 = 67L;
        private const long ReservedB05 = 86L;
        private const long ReservedB06 = 487L;
        private const int ReservedB07 = 87;
        private const int ReservedB08 = 234;
        private const long ReservedB09 = 59L;
        private const long ReservedB10 = 2250L;
        private const long ReservedB11 = 50L;
        private const long ReservedB12 = 2401L;
        private const int ReservedB13 = 8;
        private const int ReservedB14 = 0;
        private int stateX;
        private int stateY;
        /// <summary>
        /// Becomes true only after the component is created and its first late-bound call returns
        /// without throwing.
        /// </summary>
        private bool initialized;
        /// <summary>
        /// Holds the counter value after this run's increment, or 0 when the counter file did not
        /// exist yet.
        /// </summary>
        private byte trialUseCount;
        private const int LargeBufferSize = 65536;
        /// <summary>
        /// Length of the NUL-filled buffer that SpecialFolderPath hands to the shell call.
        /// </summary>
        private const int PathBufferSize = 256;
        /// <summary>
        /// Set only in the branch that then throws, so a constructed instance never observes it as
        /// true.
        /// </summary>
        private bool trialExpired;
        private const int TrialUseLimit = 100;
        private const string OrderUrl = "https://www.regnow.com/softsell/nph-softsell.cgi?item=4459-62";
        private const string TrialExpiredMessage = "Your trial version of DWG Data Miner .NET has expired.\r\nPlease see documentation for ordering information or send emails to orders@vendor.example";

        /// <summary>
        /// VBByRefStr lets the native call write into the preallocated managed string, which
        /// SpecialFolderPath then trims at the first NUL.
        /// </summary>
        [DllImport("shell32.dll", EntryPoint = "SHGetSpecialFolderPathA", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        private static extern bool SHGetSpecialFolderPath(int hwndOwner, [MarshalAs(UnmanagedType.VBByRefStr)] ref string path, short folder, bool create);
        [DllImport("mpr.dll", EntryPoint = "WNetGetConnectionA", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        private static extern int WNetGetConnection([MarshalAs(UnmanagedType.VBByRefStr)] ref string localName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string remoteName, ref int length);
        [DllImport("kernel32", EntryPoint = "GetDriveTypeA", CharSet = CharSet.Ansi, SetLastError = true, ExactSpelling = true)]
        private static extern int GetDriveType([MarshalAs(UnmanagedType.VBByRefStr)] ref string rootPath);

public DWGminer()
{
    int num2 = 0;
    if (this.initialized)
	{
		return;
	}
    // When this file is missing, a message box is shown and the constructor returns with
    // initialized still false. drawingComponent stays null, and no exception reaches the caller.
    if (!System.IO.File.Exists(System.Environment.SystemDirectory + g.p("RABUAG8AbwBsAHMAWABEAFcARwAyADAAMAA3AC4ARABMAEwA")))
    {
        Microsoft.VisualBasic.Interaction.MsgBox(g.p("TQBpAHMAcwBpAG4AZwAgAGYAaQBsAGUAIABEAFQAbwBvAGwAcwBYAEQAVwBHADIAMAAwADcALgBEAEwATAAgAGkAbgAgAGYAbwBsAGQAZQByACAA") + System.Environment.SystemDirectory, Microsoft.VisualBasic.MsgBoxStyle.Critical, g.p("RQByAHIAbwByAA=="));
        return;
    }
    try
    {
        // GetObjectValue keeps a boxed value type from being shared by reference; the ProgID comes
        // from g.p.
        this.drawingComponent = RuntimeHelpers.GetObjectValue(Microsoft.VisualBasic.Interaction.CreateObject(g.p("RABUAG8AbwBsAHMAWABEAFcARwAuAGQAdAB4AEQAcgBhAHcAaQBuAGcA"), ""));
        // Called with a single string argument from g.p; any failure here lands in the catch below
        // and leaves initialized false.
        NewLateBinding.LateCall(this.drawingComponent, null, g.p("VQBuAGwAbwBjAGsAUAByAG8AZAB1AGMAdAA="), new object[] {
            g.p("TAAzAFQANABTAEcANwBZADYARAAwAA==")
        }, null, null, null, true);
        this.initialized = true;
    }
    catch (Exception exception)
    {
        Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(exception);
        Exception exception1 = exception;
        // The error is only shown to the user and swallowed, so the caller gets an instance
        // without a usable component and without the counter being updated.
        Microsoft.VisualBasic.Interaction.MsgBox(exception1.Message + g.p("DQAKAA=="), Microsoft.VisualBasic.MsgBoxStyle.Critical, g.p("RQByAHIAbwByAA=="));
        Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
        return;
    }
    // Runs before the counter file is read, on every successful construction.
    this.DeleteCookieFiles();
    // FreeFile supplies an unused VB file number; the same number is reused for the read, the
    // rewrite and the final close.
    int num = Microsoft.VisualBasic.FileSystem.FreeFile();
    string str = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + g.p("XABkAG0AbgBfAG4AZQB0AC4AZABsAGwA");
    if (System.IO.File.Exists(str))
    {
        Microsoft.VisualBasic.FileSystem.FileOpen(num, str, Microsoft.VisualBasic.OpenMode.Input, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
        // Only the first line is read; a value that cannot be converted to an integer throws out
        // of the constructor.
        num2 = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(Microsoft.VisualBasic.FileSystem.LineInput(num));
        // The check comes before the increment: a stored 100 is accepted and rewritten as 101, and
        // the next construction sees 101 and ends here.
        if (num2 > 100)
        {
            this.trialExpired = true;
            Microsoft.VisualBasic.MsgBoxResult msgBoxResult = Microsoft.VisualBasic.Interaction.MsgBox(g.p("VABoAGUAIAB0AHIAaQBhAGwAIAB2AGUAcgBzAGkAbwBuACAAaABhAHMAIABlAHgAcABpAHIAZQBkAC4ADQAKACAARABvACAAeQBvAHUAIAB3AGEAbgB0ACAAdABvACAAbwByAGQAZQByACAAdABoAGUAIAByAGUAZwBpAHMAdABlAHIAZQBkACAAdgBlAHIAcwBpAG8AbgAgAG4AbwB3AD8A"), Microsoft.VisualBasic.MsgBoxStyle.YesNo | Microsoft.VisualBasic.MsgBoxStyle.Question, g.p("TwByAGQAZQByACAAUwBrAHkAUwBvAGYAIABTAG8AZgB0AHcAYQByAGUAJwBzACAARABXAEcAIABEAGEAdABhACAATQBpAG4AZQByACAALgBOAEUAVAA="));
            if (msgBoxResult == Microsoft.VisualBasic.MsgBoxResult.Yes)
            {
                // The target comes from g.p; nothing opens when the user answers No.
                Process.Start(g.p("aAB0AHQAcABzADoALwAvAHcAdwB3AC4AcgBlAGcAbgBvAHcALgBjAG8AbQAvAHMAbwBmAHQAcwBlAGwAbAAvAG4AcABoAC0AcwBvAGYAdABzAGUAbABsAC4AYwBnAGkAPwBpAHQAZQBtAD0ANAA0ADUAOQAtADYAMgA="));
            }
            Exception exception2 = new Exception(g.p("RABXAEcAIABEAGEAdABhACAATQBpAG4AZQByACAALgBOAEUAVAAgAGgAYQBzACAAZQB4AHAAaQByAGUAZAAuACAATwByAGQAZQByACAAaQB0ACAAbgBvAHcAIABmAHIAbwBtACAAaAB0AHQAcAA6AC8ALwB3AHcAdwAuAHMAawB5AHMAbwBmAC4AYwBvAG0A"));
            // Throwing from the constructor means the caller never receives an instance once the
            // count is exceeded.
            throw exception2;
        }
        num2++;
        Microsoft.VisualBasic.FileSystem.FileClose(new int[] {
            num
        });
        // Reopening in Output mode replaces the file's contents, so only the new count remains,
        // e.g. a stored 57 becomes 58.
        Microsoft.VisualBasic.FileSystem.FileOpen(num, str, Microsoft.VisualBasic.OpenMode.Output, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
        Microsoft.VisualBasic.FileSystem.Print(num, new object[] {
            num2
        });
    }
    else
    {
        Microsoft.VisualBasic.FileSystem.FileOpen(num, str, Microsoft.VisualBasic.OpenMode.Output, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.Default, -1);
        // A missing counter file is created holding the value from g.p, while num2 stays 0 for
        // this run.
        Microsoft.VisualBasic.FileSystem.Print(num, new object[] {
            g.p("MQA=")
        });
    }
    Microsoft.VisualBasic.FileSystem.FileClose(new int[] {
        num
    });
    // checked makes a negative stored count throw OverflowException here, since it cannot fit in a
    // byte; counts up to 101 fit.
    trialUseCount = checked((byte)num2);
}

static DWGminer()
{	
    // Only when JYUmnbB4LA7HPRkLCQ.O9hsAw7lstyaofsKbe.v returns a different string for the Base64
    // token does the block below run.
    if (JYUmnbB4LA7HPRkLCQ.O9hsAw7lstyaofsKbe.v(System.Convert.ToBase64String(typeof(DWGminer).Assembly.GetName().GetPublicKeyToken()), "RIPSaLKHUbsq0y8mb1") != "zJ+jYq8hUvwWgzRXxXrEh2HWuLIZLJi8f8b09VPT9+g=")
    {
        byte ___ = (byte)(49);
        // Subtracting the value from itself leaves zero, so the next division throws
        // DivideByZeroException; thrown from a static constructor, it surfaces as
        // TypeInitializationException on every later use of DWGminer.
        ___ -= ___;
        //this will blow up (Divide By Zero is intentional!)
        ___ /= ___;
    }
}

private object DeleteCookieFiles()
{
    // The folder path ends in a backslash, so the bare file names that Dir returns can be appended
    // directly.
    string cookiesFolder = this.SpecialFolderPath(SpecialFolderId.Cookies);
    string namePart = g.p("cgBlAGcAbgBvAHcAWwA=");
    // Dir called with a pattern starts a new search and returns the first matching name, or an
    // empty string when nothing matches.
    string checkForFile = Microsoft.VisualBasic.FileSystem.Dir(cookiesFolder + g.p("KgA=") + namePart + g.p("KgAuAHQAeAB0AA=="), Microsoft.VisualBasic.FileAttribute.Normal);
    while (Microsoft.VisualBasic.CompilerServices.Operators.CompareString(checkForFile, "", false) != 0)
    {
        // Kill needs the full path because Dir yields names only; each match is deleted before
        // asking for the next one.
        Microsoft.VisualBasic.FileSystem.Kill(cookiesFolder + checkForFile);
        // Dir with no arguments continues the search started above; the empty string it returns
        // after the last match ends the loop.
        checkForFile = Microsoft.VisualBasic.FileSystem.Dir();
    }
    // Always returns null; callers use it only for its side effect.
    return null;
}

/// <summary>
/// Returns the path of a special folder through SHGetSpecialFolderPath, with a trailing backslash so
/// that file names can be appended to it.
/// </summary>
private string SpecialFolderPath(SpecialFolderId folder)
{
    string path = new string('\0', PathBufferSize);
    // The return value is ignored; if nothing is written, the buffer stays all NUL and the method
    // returns just a backslash.
    SHGetSpecialFolderPath(0, ref path, (short)folder, false);
    // The shell writes a NUL-terminated string, so everything after the first NUL is padding from
    // the buffer.
    int end = path.IndexOf('\0');
    return (end < 0 ? path : path.Substring(0, end)) + "\\";
}

/// <summary>
/// Recursive copy of an ADO recordset into a late-bound 2-D array, one record per row. The caller
/// owns the grid and must size it for every row and column written, including rows added by child
/// recordsets; this method never resizes it. Rows are shared across recursion through the ref grid
/// and the ref row counter, so child rows follow the rows already written; column is local.
/// depth grows by 4 per level but is not used to offset anything.
/// </summary>
private void CopyRecordsetToArray(object recordset, int depth, bool includeHeader, ref object grid, object fieldFilter, ref int row)
{
    int column = 0;
    bool include;
    if (includeHeader)
    {
        object fieldCollection = NewLateBinding.LateGet(recordset, null, g.p("ZgBpAGUAbABkAHMA"), new object[0], null, null, null);
        // Count minus one gives the last zero-based field index, so an empty field collection
        // skips the loop.
        int lastField = Conversions.ToInteger(Operators.SubtractObject(NewLateBinding.LateGet(fieldCollection, null, g.p("QwBvAHUAbgB0AA=="), new object[0], null, null, null), 1));
        for (int fieldIndex = 0; fieldIndex <= lastField; fieldIndex++)
        {
            object fieldName = NewLateBinding.LateGet(NewLateBinding.LateIndexGet(recordset, new object[] { fieldIndex }, null), null, g.p("bgBhAG0AZQA="), new object[0], null, null, null);
            // Fields whose name equals the g.p value are skipped entirely and use no grid column.
            if (!Operators.ConditionalCompareObjectNotEqual(fieldName, g.p("JABUAGUAeAB0AA=="), false))
            {
                continue;
            }
            include = false;
            // A null filter accepts every field; a string accepts one name, compared
            // case-insensitively; an array accepts any name it lists.
            if (fieldFilter == null)
            {
                include = true;
            }
            else if (Microsoft.VisualBasic.Information.VarType(fieldFilter) == Microsoft.VisualBasic.VariantType.String)
            {
                if (Microsoft.VisualBasic.Strings.StrComp(Conversions.ToString(fieldFilter), Conversions.ToString(fieldName), Microsoft.VisualBasic.CompareMethod.Text) == 0)
                {
                    include = true;
                }
            }
            else if (Microsoft.VisualBasic.Information.IsArray(fieldFilter))
            {
                // The scan starts at index 0, so an array filter is read as zero-based over its
                // first dimension.
                int upper = Microsoft.VisualBasic.Information.UBound((System.Array)fieldFilter, 1);
                for (int filterIndex = 0; filterIndex <= upper; filterIndex++)
                {
                    string filterName = Conversions.ToString(NewLateBinding.LateIndexGet(fieldFilter, new object[] { filterIndex }, null));
                    if (Microsoft.VisualBasic.Strings.StrComp(filterName, Conversions.ToString(fieldName), Microsoft.VisualBasic.CompareMethod.Text) == 0)
                    {
                        include = true;
                        break;
                    }
                }
            }
            // A filter of any other type leaves include false, so no field from this recordset is
            // written.
            if (include)
            {
                // The last index argument is the value being stored, so this writes grid(row,
                // column) = fieldName.
                NewLateBinding.LateIndexSet(grid, new object[] { row, column, fieldName }, null);
                column++;
            }
        }
        // The header consumes one row even when the filter matched no field and the row stays
        // empty.
        row++;
    }
    // Loops until the EOF property compares equal to true, writing one grid row per record.
    while (Operators.ConditionalCompareObjectNotEqual(NewLateBinding.LateGet(recordset, null, g.p("RQBPAEYA"), new object[0], null, null, null), true, false))
    {
        column = 0;
        foreach (object field in (IEnumerable)NewLateBinding.LateGet(recordset, null, g.p("ZgBpAGUAbABkAHMA"), new object[0], null, null, null))
        {
            object fieldName = NewLateBinding.LateGet(field, null, g.p("TgBhAG0AZQA="), new object[0], null, null, null);
            if (!Operators.ConditionalCompareObjectNotEqual(fieldName, g.p("JABUAGUAeAB0AA=="), false))
            {
                continue;
            }
            // Fields of type 136 are not copied as values; their value is treated as a child
            // recordset and handled by recursion in the else branch.
            if (Operators.ConditionalCompareObjectNotEqual(NewLateBinding.LateGet(field, null, g.p("VAB5AHAAZQA="), new object[0], null, null, null), 136, false))
            {
                include = false;
                if (fieldFilter == null)
                {
                    include = true;
                }
                else if (Microsoft.VisualBasic.Information.VarType(fieldFilter) == Microsoft.VisualBasic.VariantType.String)
                {
                    if (Microsoft.VisualBasic.Strings.StrComp(Conversions.ToString(fieldFilter), Conversions.ToString(fieldName), Microsoft.VisualBasic.CompareMethod.Text) == 0)
                    {
                        include = true;
                    }
                }
                else if (Microsoft.VisualBasic.Information.IsArray(fieldFilter))
                {
                    int upper = Microsoft.VisualBasic.Information.UBound((System.Array)fieldFilter, 1);
                    for (int filterIndex = 0; filterIndex <= upper; filterIndex++)
                    {
                        string filterName = Conversions.ToString(NewLateBinding.LateIndexGet(fieldFilter, new object[] { filterIndex }, null));
                        if (Microsoft.VisualBasic.Strings.StrComp(filterName, Conversions.ToString(fieldName), Microsoft.VisualBasic.CompareMethod.Text) == 0)
                        {
                            include = true;
                            break;
                        }
                    }
                }
                if (include)
                {
                    object fieldValue = NewLateBinding.LateGet(field, null, g.p("VgBhAGwAdQBlAA=="), new object[0], null, null, null);
                    NewLateBinding.LateIndexSet(grid, new object[] { row, column, fieldValue }, null);
                    column++;
                }
            }
            else
            {
                // The child is rewound first so all of its records are copied, then closed once
                // recursion returns.
                object childRecordset = NewLateBinding.LateGet(field, null, g.p("VgBhAGwAdQBlAA=="), new object[0], null, null, null);
                NewLateBinding.LateCall(childRecordset, null, g.p("TQBvAHYAZQBGAGkAcgBzAHQA"), new object[0], null, null, null, true);
                // Child rows are written at the shared row counter; e.g. with the parent at row 2
                // and a child of three records without header, row becomes 5, and the parent's own
                // increment then makes it 6.
                this.CopyRecordsetToArray(childRecordset, depth + 4, includeHeader, ref grid, fieldFilter, ref row);
                NewLateBinding.LateCall(childRecordset, null, g.p("QwBsAG8AcwBlAA=="), new object[0], null, null, null, true);
            }
        }
        row++;
        // row is advanced before moving the cursor, so the next record starts on a fresh row.
        NewLateBinding.LateCall(recordset, null, g.p("TQBvAHYAZQBOAGUAeAB0AA=="), new object[0], null, null, null, true);
    }
}

        private enum SpecialFolderId
        {
            /// <summary>
            /// Passed to SpecialFolderPath as the folder identifier for the cookies folder.
            /// </summary>
            Cookies = 33
        }
    }
}
