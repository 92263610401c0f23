/*
 * Declares the xl_Style enumeration, twelve named values with no behavior of their own.
 */
using System;
using A = DocumentFormat.OpenXml.Drawing;
using DC = DocumentFormat.OpenXml.Drawing.Charts;
using DDS = DocumentFormat.OpenXml.Drawing.Spreadsheet;
using DO = DocumentFormat.OpenXml;
using DOP = DocumentFormat.OpenXml.Packaging;
using DOX = DocumentFormat.OpenXml.Spreadsheet;
namespace ox {
public enum xl_Style {
  /// <summary>
  /// Values follow declaration order, Normal 0 through DateTime 11, so reordering changes each
  /// member's integer value.
  /// </summary>
  Normal,Date,Bold,Red,Num0,Num1,Num2,Num3,Num4,Num5,Num6,DateTime
}
}
