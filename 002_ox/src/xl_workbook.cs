/*
 * Creates a new spreadsheet file at a given path, sets up its workbook part with a fixed
 * stylesheet and an empty sheet list, and hands out xl_sheet objects for named sheets. Every
 * requested sheet name is first cleaned and then made unique, compared case-insensitively against
 * the names already issued by this workbook. The stylesheet is built once in the constructor, and
 * the positions of its cell formats become the style index numbers that cells refer to. Close ends
 * the package and is meant to be the last call, after all sheets are added.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;

namespace ox
{
    public class xl_workbook
    {
        /// <summary>
        /// Names already issued, used only as a set; the values are always empty strings. The
        /// case-insensitive comparer makes "Sales" and "sales" collide, so the second becomes
        /// "sales1".
        /// </summary>
        private Dictionary<string, string> _sheetnames;
        private SpreadsheetDocument _doc;
        /// <summary>
        /// Internal rather than private, so other types in this assembly can reach the workbook
        /// part; it is the same object later read back through _doc.WorkbookPart.
        /// </summary>
        internal WorkbookPart _workbookPart;

        /// <summary>
        /// Creates the file at fn right away. The workbook part must exist before the styles part,
        /// because the styles part is added as a child of it.
        /// </summary>
        public xl_workbook(string fn)
        {
            _sheetnames = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

            _doc = SpreadsheetDocument.Create(fn, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook);

            _workbookPart = _doc.AddWorkbookPart();

            WorkbookStylesPart wbsp = _doc.WorkbookPart.AddNewPart<WorkbookStylesPart>();
            wbsp.Stylesheet = xl_Stylesheet();
            
            // The Sheets element starts empty here; nothing in this class appends Sheet entries to
            // it.
            _workbookPart.Workbook = new Workbook();
            _workbookPart.Workbook.Append(new Sheets());
        }

        /// <summary>
        /// Ends the package; calling AddSheet after this is outside what the class supports.
        /// </summary>
        public void Close() { _doc.Close(); }
        /// <summary>
        /// colwidths defaults to null and is passed unchanged to OpenWriter, which receives the
        /// cleaned, de-duplicated name through the new sheet.
        /// </summary>
        public xl_sheet AddSheet(string sheetname, int[] colwidths = null)
        {
            sheetname = SheetNameAdd(sheetname);

            xl_sheet sheet = new xl_sheet(this, sheetname);
            sheet.OpenWriter(colwidths);
            return sheet;
        }

        /// <summary>
        /// Same name handling as AddSheet, but OpenWriter is not called, so the caller decides when
        /// and how the sheet's writer is opened.
        /// </summary>
        public xl_sheet AddSheetNoWriter(string sheetname)
        {
            sheetname = SheetNameAdd(sheetname);

            return new xl_sheet(this, sheetname);
        }

        /// <summary>
        /// Builds the stylesheet in the element order numbering formats, fonts, fills, borders,
        /// cell formats. Every Count is taken from the child count after appending, so adding an
        /// entry keeps Count correct without editing a number.
        /// </summary>
        private Stylesheet xl_Stylesheet()
        {
            Stylesheet stylesheet = new Stylesheet(  );

            #region Numbers

            // Only ids 165 to 169 are declared; the built-in ids 3, 4, 14 and 22 used below need
            // no entry in this list.
            NumberingFormats numberingFormats = new NumberingFormats();

            numberingFormats.Append(new NumberingFormat()
            {
                NumberFormatId = (UInt32Value)(UInt32)165U,
                FormatCode = (StringValue)"#,##0.0"
            });

            numberingFormats.Append(new NumberingFormat()
            {
                NumberFormatId = (UInt32Value)(UInt32)166U,
                FormatCode = (StringValue)"#,##0.000"
            });
            numberingFormats.Append(new NumberingFormat()
            {
                NumberFormatId = (UInt32Value)(UInt32)167U,
                FormatCode = (StringValue)"#,##0.0000"
            });
            numberingFormats.Append(new NumberingFormat()
            {
                NumberFormatId = (UInt32Value)(UInt32)168U,
                FormatCode = (StringValue)"#,##0.00000"
            });
            numberingFormats.Append(new NumberingFormat()
            {
                NumberFormatId = (UInt32Value)(UInt32)169U,
                FormatCode = (StringValue)"#,##0.000000"
            });
            
            numberingFormats.Count = (UInt32Value)(uint)numberingFormats.ChildElements.Count;


            stylesheet.Append(numberingFormats );
            #endregion




            // The font position is the FontId used below: 0 is plain, 1 is bold, 2 is the
            // red-coloured font.
            Fonts fonts = new Fonts() { KnownFonts = BooleanValue.FromBoolean(true), };

            fonts.Append(new Font()
            {
                FontSize = new FontSize() { Val = 11D },
                FontName = new FontName() { Val = "Calibri" },
                FontFamilyNumbering = new FontFamilyNumbering() { Val = 2 },
                FontScheme = new FontScheme() { Val = FontSchemeValues.Minor },
            });

            fonts.Append( new Font()
            {
                FontSize = new FontSize() { Val = 11D },
                FontName = new FontName() { Val = "Calibri" },
                FontFamilyNumbering = new FontFamilyNumbering() { Val = 2 },
                FontScheme = new FontScheme() { Val = FontSchemeValues.Minor },
                Bold = new Bold(),
            } );

            fonts.Append(new Font()
            {
                FontSize = new FontSize() { Val = 11D },
                FontName = new FontName() { Val = "Calibri" },
                FontFamilyNumbering = new FontFamilyNumbering() { Val = 2 },
                FontScheme = new FontScheme() { Val = FontSchemeValues.Minor },
                Color = new Color() { Rgb = "FF0000" },
            });
            fonts.Count = (UInt32Value)(uint)fonts.ChildElements.Count;
            stylesheet.Append(fonts);

            // Kept as the first two fills, the pair spreadsheet applications expect at ids 0 and
            // 1, even though every cell format here uses FillId 0.
            Fills fills = new Fills();

            // FillId = 0 - Fill = None
            fills.Append(new Fill()
            {
                PatternFill = new PatternFill() { PatternType = PatternValues.None }
            });

            // FillId = 1 - Fill = gray125
            fills.Append(new Fill()
            {
                PatternFill = new PatternFill() { PatternType = PatternValues.Gray125 }
            });
            fills.Count = (UInt32Value)(uint)fills.ChildElements.Count;
            stylesheet.Append(fills);

            Borders borders = new Borders();

            // BorderId = 0 - No borders
            borders.Append(new Border()
            {
                LeftBorder = new LeftBorder(),
                RightBorder = new RightBorder(),
                TopBorder = new TopBorder(),
                BottomBorder = new BottomBorder(),
                DiagonalBorder = new DiagonalBorder()
            });
            borders.Count = (UInt32Value)(uint)borders.ChildElements.Count;
            stylesheet.Append(borders);

            // The position of each CellFormat is its StyleIndex, so inserting, removing or
            // reordering entries shifts every later index and changes how existing callers' cells
            // are formatted; append new formats at the end.
            CellFormats cellFormats = new CellFormats();

            // StyleIndex = 0 - no formatting anything
            cellFormats.Append(new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                BorderId = (UInt32Value)0U,
                FillId = (UInt32Value)0U,
            });

            // StyleIndex = 1 - date (standard format 14)
            cellFormats.Append(new CellFormat()
            {
                NumberFormatId = (UInt32Value)14U,
                FormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                BorderId = (UInt32Value)0U,
                FillId = (UInt32Value)0U,
                ApplyNumberFormat = BooleanValue.FromBoolean(true),
            });

            // StyleIndex = 2 - Bold
            cellFormats.Append(new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FormatId = (UInt32Value)0U,
                FontId = (UInt32Value)1U,
                BorderId = (UInt32Value)0U,
                FillId = (UInt32Value)0U,
            });
            // StyleIndex = 3 - Red Font
            cellFormats.Append(new CellFormat()
            {
                NumberFormatId = (UInt32Value)0U,
                FormatId = (UInt32Value)0U,
                FontId = (UInt32Value)2U,
                BorderId = (UInt32Value)0U,
                FillId = (UInt32Value)0U,
            });
            // StyleIndex = 4 - #,##0 (standard format 3)
            cellFormats.Append(new CellFormat()
            {
                NumberFormatId = (UInt32Value)3U,
                FormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                BorderId = (UInt32Value)0U,
                FillId = (UInt32Value)0U,
                ApplyNumberFormat = BooleanValue.FromBoolean(true),
            });

            // StyleIndex = 5 - #,##0.0
            cellFormats.Append(new CellFormat()
            {
                NumberFormatId = (UInt32Value)165U,
                FormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                BorderId = (UInt32Value)0U,
                FillId = (UInt32Value)0U,
                ApplyNumberFormat = BooleanValue.FromBoolean(true),
            });

            // StyleIndex = 6 - #,##0.00 (standard format 4)
            cellFormats.Append(new CellFormat()
            {
                NumberFormatId = (UInt32Value)4U,
                FormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                BorderId = (UInt32Value)0U,
                FillId = (UInt32Value)0U,
                ApplyNumberFormat = BooleanValue.FromBoolean(true),
            });

            // StyleIndex = 7 - “#,##0.000”
            cellFormats.Append(new CellFormat()
            {
                NumberFormatId = (UInt32Value)166U,
                FormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                BorderId = (UInt32Value)0U,
                FillId = (UInt32Value)0U,
                ApplyNumberFormat = BooleanValue.FromBoolean(true),
            });

            // StyleIndex = 8 - “#,##0.0000”
            cellFormats.Append(new CellFormat()
            {
                NumberFormatId = (UInt32Value)167U,
                FormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                BorderId = (UInt32Value)0U,
                FillId = (UInt32Value)0U,
                ApplyNumberFormat = BooleanValue.FromBoolean(true),
            });

            // StyleIndex = 9 - “#,##0.00000”
            cellFormats.Append(new CellFormat()
            {
                NumberFormatId = (UInt32Value)168U,
                FormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                BorderId = (UInt32Value)0U,
                FillId = (UInt32Value)0U,
                ApplyNumberFormat = BooleanValue.FromBoolean(true),
            });

            // StyleIndex = 10 - “#,##0.000000”
            cellFormats.Append(new CellFormat()
            {
                NumberFormatId = (UInt32Value)169U,
                FormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                BorderId = (UInt32Value)0U,
                FillId = (UInt32Value)0U,
                ApplyNumberFormat = BooleanValue.FromBoolean(true),
            });

            // StyleIndex = 11 - date and time (standard format 22)
            cellFormats.Append(new CellFormat()
            {
                NumberFormatId = (UInt32Value)22U,
                FormatId = (UInt32Value)0U,
                FontId = (UInt32Value)0U,
                BorderId = (UInt32Value)0U,
                FillId = (UInt32Value)0U,
                ApplyNumberFormat = BooleanValue.FromBoolean(true),
            });


            // Twelve formats are appended above, so Count comes out as 12 and the valid style
            // indexes are 0 to 11.
            cellFormats.Count = (UInt32Value)(uint)cellFormats.ChildElements.Count;
            stylesheet.Append(cellFormats);

            return stylesheet;

        }

        /// <summary>
        /// Replaces each character not allowed in sheet names with a space, then limits the name to
        /// 31 characters. For example "Q1/Q2 [draft]" becomes "Q1 Q2  draft " after replacement,
        /// "Q1 Q2 draft " after the double-space pass, and "Q1 Q2 draft" after Trim.
        /// </summary>
        private string SheetNameClean(string sheetname)
        {
            // A null name is treated like an empty one and ends up as "Sheet".
            if (sheetname == null) { sheetname = ""; }
            sheetname = sheetname.Replace(':', ' ').Replace('\\', ' ').Replace('/', ' ').Replace('?', ' ').Replace('*', ' ').Replace('[', ' ').Replace(']', ' ');
            sheetname = sheetname.Replace("  ", " ");
            // Truncation happens before Trim, so a name cut at 31 characters with trailing spaces
            // can come out shorter than 31.
            if (sheetname.Length > 31) { sheetname = sheetname.Substring(0, 31); }
            sheetname = sheetname.Trim();
            // Catches names that were empty, null or made only of replaced characters and spaces.
            if (sheetname == "") { sheetname = "Sheet"; }
            return sheetname;
        }
        /// <summary>
        /// Returns the name actually registered, which may differ from the request; callers must
        /// use the returned value rather than their own string.
        /// </summary>
        private string SheetNameAdd(string sheetname)
        {
            sheetname = SheetNameClean(sheetname);

            // First use of a cleaned name is accepted unchanged and recorded.
            if (!_sheetnames.ContainsKey(sheetname))
            {
                _sheetnames.Add(sheetname, "");
            }
            else
            {
                // On a clash, tries save+"1", save+"2" and so on until a free name is found. With
                // "Sales" and "Sales1" already taken, "Sales" gives "Sales2".
                int i = 0; string save = sheetname;
                do
                {
                    i += 1;
                    string s = i.ToString();
                    // Restarts from the saved base on every pass, so suffixes replace rather than
                    // stack; without this reset "Sales" would become "Sales12" instead of
                    // "Sales2".
                    sheetname = save;
                    // Shortens the base to make room for the suffix, keeping the result within 31
                    // characters. A taken 31-character name with i = 1 keeps its first 30
                    // characters plus "1"; at i = 10 it keeps 29 plus "10".
                    if (sheetname.Length > (31 - s.Length)) { sheetname = sheetname.Substring(0, (31 - s.Length)); }
                    sheetname += s;
                } while (_sheetnames.ContainsKey(sheetname));
                // Records the suffixed name so a later request for the same base continues past
                // it.
                _sheetnames.Add(sheetname, "");
            }
            return sheetname;
        }

    }
}
