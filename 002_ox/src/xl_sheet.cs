/*
 * Streams one worksheet of a SpreadsheetML workbook through an OpenXmlWriter. The constructor adds
 * a worksheet part and registers it in the workbook, OpenWriter starts the Worksheet with optional
 * column widths and opens SheetData, the Cell methods append cells, and Close ends everything.
 * _r_last holds the row currently open, so a change of row number closes it; all cells of a row
 * must be written together, between OpenWriter and Close.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Globalization;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;

namespace ox {
  public class xl_sheet {
    private xl_workbook _wb;
    private WorkbookPart _workbookPart;
    private WorksheetPart _worksheetPart;
    private OpenXmlWriter _oxw;

    /// <summary>
    /// -1 means no Row element is open.
    /// </summary>
    private Int32 _r_last = -1;
    internal xl_sheet(xl_workbook wb, string sheetName) {
      _wb = wb;
      _workbookPart = wb._workbookPart;
      _worksheetPart = AddWorksheetPart(_workbookPart, sheetName); 
    }

    public void OpenWriter(Int32[] colwidths = null) {
      _oxw = OpenXmlWriter.Create(_worksheetPart);
      _oxw.WriteStartElement(new Worksheet());

      if(colwidths != null) {
        _oxw.WriteStartElement(new Columns());

        // Each width becomes a Column covering a single 1-based column, e.g. {10, 20} gives column
        // 1 width 10 and column 2 width 20.
        for(int i=0; i < colwidths.Length; i++) {
          List<OpenXmlAttribute> attrs = new List<OpenXmlAttribute>();
          attrs.Add(new OpenXmlAttribute("min", null, (i + 1).ToString()));
          attrs.Add(new OpenXmlAttribute("max", null, (i + 1).ToString()));
          attrs.Add(new OpenXmlAttribute("width", null, colwidths[i].ToString()));
          _oxw.WriteStartElement(new Column(), attrs);  
          _oxw.WriteEndElement();
        }

        _oxw.WriteEndElement();
      }
      _oxw.WriteStartElement(new SheetData()); 
    }

    public void Close() {
      // Ends any open row, then SheetData, then Worksheet, in nesting order.
      CellCloseRow();
      _oxw.WriteEndElement();
      _oxw.WriteEndElement();
      _oxw.Close();  
    }

    /// <summary>
    /// Converts a 1-based column number to letters. For example, 28 becomes 27, giving 'B' and then
    /// 1 for 'A', so "AB"; 703 gives "AAA".
    /// </summary>
    private static string CellRef(int r, int c) {
      if(c<=26) {
        return (char)(64+c) + r.ToString();
      }
      else if(c<=702) {
        c--;
        char cb = (char)(65 + (c%26));
        c /= 26;
        char ca = (char)(64 + c);
        return ca.ToString() + cb + r.ToString();
      }
      else {
        c--;
        char cc = (char)(65 + (c%26));
        c /= 26;
        c--;
        char cb = (char)(65 + (c%26));
        char ca = (char)(64 + (c/26));
        return ca.ToString() + cb + cc + r.ToString();   
      }
    }

    private WorksheetPart AddWorksheetPart(WorkbookPart workbookPart, string sheetname) {
      _r_last = -1;                                                      
    
      WorksheetPart worksheetPart = workbookPart.AddNewPart<WorksheetPart>();
      // The relationship id ties the Sheet entry to this part, and SheetId is the existing sheet
      // count plus one, so a third sheet gets 3.
      string relationshipId = workbookPart.GetIdOfPart(worksheetPart);

      // Add Sheets to the Workbook.
      Sheet sheet = new Sheet() {
          Name = sheetname,
          SheetId = (UInt32) (workbookPart.Workbook.Sheets.Count() + 1),
          Id = relationshipId
      };

      workbookPart.Workbook.Sheets.Append(sheet);
      return worksheetPart;
    }
    public void CellText(int r, int c, xl_Style s, string text) {
      // https://msdn.microsoft.com/en-us/library/office/ff521261.aspx
      // Most control characters in the range U+0000 to U+001F or U+007F are not legal in an XML 1.0 document, 
      // except for U+0009 – CHARACTER TABULATION, U+000A – LINE FEED, and U+000D – CARRIAGE RETURN.
      // #x9 | #xA | #xD | [#x20-#xD7FF] | [#xE000-#xFFFD] | [#x10000-#x10FFFF] 
      
      text = Regex.Replace(text, @"[^\x09\x0A\x0D\x20-\uD7FF\uE000-\uFFFD\uD800-\uDFFF]|[\uD800-\uDBFF](?![\uDC00-\uDFFF])|(?<![\uD800-\uDBFF])[\uDC00-\uDFFF]", "");
        
      // The regex has already removed characters illegal in XML 1.0 and unpaired surrogates; Cell
      // then marks the value t="str" so it is stored inline.
      Cell(r, c, s, text);
    }

    public void CellDecimal(int r, int c, xl_Style s, decimal dec) {
      // Writes up to 16 decimals with no trailing zeros and an invariant '.', e.g. 1.50m becomes
      // "1.5".
      Cell(r, c, s, dec.ToString("0.################", CultureInfo.InvariantCulture), true);
    }
    public void CellDouble(int r, int c, xl_Style s, double d) {
      Cell(r, c, s, d.ToString(CultureInfo.InvariantCulture), true);
    }
    public bool CellDateTry(int r, int c, DateTime dt) {
      return CellDateFormatTry(r, c, xl_Style.Date, dt);
    }
    public bool CellDateTimeTry(int r, int c, DateTime dt) {
      return CellDateFormatTry(r, c, xl_Style.DateTime, dt);
    }
    private bool CellDateFormatTry(int r, int c, xl_Style s, DateTime dt) {
      try {
        // Dates before 1900-01-01 and any exception both return false, and no cell is written.
        if(dt < new DateTime(1900, 01, 01)) {
          return false;
        }
        var d = dt.ToOADate();
        if(d < 0) {
          return false;
        }
        
        // Stored as an OLE serial number, e.g. 1900-01-01 is 2, and the Date or DateTime style
        // makes it display as a date.
        CellDouble(r, c, s, d);
        return true;
      }
      catch(Exception) {
        return false;
      }
    }

    private void Cell(int r, int c, xl_Style s, string text, bool numeric = false) { 
      // A new row number closes the previous Row and opens one with its r attribute.
      if(_r_last != r) {
        CellCloseRow(); 
        _r_last = r;
        List<OpenXmlAttribute> attrs = new List<OpenXmlAttribute>();
        attrs.Add(new OpenXmlAttribute("r", null, r.ToString()));
        _oxw.WriteStartElement(new Row(), attrs);
      }
      
      List<OpenXmlAttribute> attrs2 = new List<OpenXmlAttribute>();
      // Numeric cells omit t, so they default to numbers.
      if(!numeric) {
        attrs2.Add(new OpenXmlAttribute("t", null, "str"));   
      }
      attrs2.Add(new OpenXmlAttribute("r", null, CellRef(r, c))); 

      // Normal omits s; other styles write their enum value as the style index.
      if(s != xl_Style.Normal) {
        attrs2.Add(new OpenXmlAttribute("s", null, ((int)s).ToString()));
      }

      _oxw.WriteStartElement(new Cell(), attrs2);
      _oxw.WriteElement(new CellValue(text));
      _oxw.WriteEndElement();
    }

    private void CellCloseRow() {
      // Only closes when a row is open.
      if(_r_last > 0) {
        _oxw.WriteEndElement();
        _r_last = -1;
      }
    }
  }
}
