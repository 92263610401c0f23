''' <summary>
''' Text helpers for the imports.
''' </summary>
Friend Module basIW

    ''' <summary>
    ''' Splits one text into delimited fields with the delimited input's splitter
    ''' (iwiDelim_Feeder.ConvertDelimited2). fld gets the fields 0-based, at most max of them, and
    ''' the count is returned. For example a,"b,c" with delimiter "," and qualifier a quote gives
    ''' {"a", "b,c"} and 2. An empty delimiter gives 0.
    ''' </summary>
    Friend Function IW_ConvertDelimited(ByVal s As String, ByVal delim As String, ByVal textQual As String, ByRef fld() As String, ByVal max As Integer) As Integer
        Dim rd As iwiDelim_Feeder.ConvertDelimited_ReadLineDelegate = Function()
                                                                          Dim r As String = s
                                                                          s = Nothing
                                                                          Return r
                                                                      End Function
        If Not iwiDelim_Feeder.ConvertDelimited2(rd, delim, textQual, fld, max) Then fld = New String() {} : Return 0
        ' fld(0) is the raw line.
        fld = fld.Skip(1).ToArray()
        Return fld.Length
    End Function

    ''' <summary>
    ''' Reads a list such as "1,3,5-7" into arr (0-based: 1, 3, 5, 6, 7) and its count n. Parts that
    ''' are not numbers or ranges are skipped; "" gives n = 0.
    ''' </summary>
    Friend Sub IW_ParseIntegerList(ByVal s As String, ByRef arr() As Integer, ByRef n As Integer)
        Dim l As New List(Of Integer)
        For Each p As String In Split(s & "", ",")
            Dim r() As String = Split(p, "-", 2)
            If IsNumeric(r(0)) AndAlso IsNumeric(r(r.Length - 1)) Then
                For i As Integer = CInt(r(0)) To CInt(r(r.Length - 1))
                    l.Add(i)
                Next
            End If
        Next
        arr = l.ToArray()
        n = l.Count
    End Sub

End Module
