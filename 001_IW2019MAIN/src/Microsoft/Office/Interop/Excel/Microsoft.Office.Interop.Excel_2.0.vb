' Declares the Excel workbook and worksheet COM interfaces this program calls. Each member's
' DispId fixes the dispatch id that the call reaches on the Excel object. The TypeIdentifier
' attribute, together with the standard Excel GUIDs, lets these local declarations stand for the
' same COM types. Callers reach a worksheet through Worksheets and then read cells and ranges from
' it.
Imports IW2019MAIN
Imports System.Runtime.InteropServices

Namespace Global.Microsoft.Office.Interop.Excel

    <ComImport(), Guid("000208DA-0000-0000-C000-000000000046"), TypeIdentifier()> _
    Public Interface _Workbook
        ''' <summary>
        ''' LCIDConversion(3) makes the runtime pass the caller's locale id as the fourth unmanaged
        ''' argument, after the three optional Variants. An omitted Object argument is sent as an
        ''' empty Variant.
        ''' </summary>
        <LCIDConversion(3), DispId(&H115)> _
        Sub Close(<[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal SaveChanges As Object = Nothing, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal Filename As Object = Nothing, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal RouteWorkbook As Object = Nothing)
        <DispId(&H128)> _
        ReadOnly Property [ReadOnly]() As Boolean
        <DispId(&H1EE)> _
        ReadOnly Property Worksheets() As <MarshalAs(UnmanagedType.Interface)> Sheets
        ''' <summary>
        ''' The locale id goes in at position 12, after all twelve SaveAs arguments. AccessMode is
        ''' the only argument typed as an enum rather than a Variant.
        ''' </summary>
        <LCIDConversion(12), DispId(&H785)> _
        Sub SaveAs(<[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal Filename As Object = Nothing, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal FileFormat As Object = Nothing, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal Password As Object = Nothing, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal WriteResPassword As Object = Nothing, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal ReadOnlyRecommended As Object = Nothing, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal CreateBackup As Object = Nothing, <[In]()> Optional ByVal AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal ConflictResolution As Object = Nothing, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal AddToMru As Object = Nothing, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal TextCodepage As Object = Nothing, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal TextVisualLayout As Object = Nothing, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal Local As Object = Nothing)
    End Interface

    <ComImport(), Guid("000208D8-0000-0000-C000-000000000046"), TypeIdentifier()> _
    Public Interface _Worksheet
        <DispId(&H6E)> _
        Property Name() As <MarshalAs(UnmanagedType.BStr)> String
        <DispId(&HEE)> _
        ReadOnly Property Cells() As <MarshalAs(UnmanagedType.Interface)> Range
        <DispId(&HF1)> _
        ReadOnly Property Columns() As <MarshalAs(UnmanagedType.Interface)> Range
        ''' <summary>
        ''' Because this is the default property, ws("A1") or ws(c1, c2) on a _Worksheet calls Range
        ''' with Cell1 and the optional Cell2.
        ''' </summary>
        <DispId(&HC5)> _
        Default ReadOnly Property Range(<[In](), MarshalAs(UnmanagedType.Struct)> ByVal Cell1 As Object, <[In](), MarshalAs(UnmanagedType.Struct)> Optional ByVal Cell2 As Object = Nothing) As <MarshalAs(UnmanagedType.Interface)> Range
        <DispId(&H102)> _
        ReadOnly Property Rows() As <MarshalAs(UnmanagedType.Interface)> Range
        <DispId(&H19C)> _
        ReadOnly Property UsedRange() As <MarshalAs(UnmanagedType.Interface)> Range
    End Interface

End Namespace
