Imports System.Windows.Forms

''' <summary>
''' Database outputs: delimited records imported into MariaDB, PostgreSQL and (through unixODBC)
''' MariaDB, read back with SQL and in the table viewer; the ODBC connect-string dialog; SQL Server
''' and Oracle up to their failed connection. The servers run on 127.0.0.1 with user, password and
''' database iwtest (.ci/run); the tests fail when they don't answer.
''' </summary>
Public Class DatabaseOutputTests

  Private Const MariaOdbc As String = "DRIVER={MariaDB Unicode};Server=127.0.0.1;Uid=iwtest;Pwd=iwtest;Database=iwtest;"
  Private Const PgOdbc As String = "DRIVER={PostgreSQL Unicode};Server=127.0.0.1;Uid=iwtest;Pwd=iwtest;Database=iwtest;"

  ''' <summary>
  ''' Imports the lines ("id,name,amount", or a date and time third) into the output with the
  ''' program's delimited input: a Record marker on lines starting with a digit, the id as update
  ''' key. Returns the messages.
  ''' </summary>
  Private Shared Function RunImport(output As iwoBase, lines As String, tableAction As iwoBase.iwTableActionEnum,
                                    Optional rec As iwoBase.iwRecordActionEnum = iwoBase.iwRecordActionEnum.Insert, Optional thirdType As String = "Double") As String
    Dim fn As String = Path.GetTempFileName()
    File.WriteAllText(fn, lines)
    Dim inp As New iwiDelim
    inp.m_SourceFile = fn
    Dim mrk As iwiBase_Marker = Nothing
    inp.Marker_Add(mrk)
    mrk.MarkerString = "#"
    mrk.Type_FR = "Record"
    Dim names() As String = {"Id", "Name", "Amount"}
    Dim types() As String = {"Long", "Text", thirdType}
    For i As Integer = 0 To 2
      Dim fld As iwiBase_Field = Nothing
      inp.Field_Add(fld)
      fld.Name = names(i)
      fld.m_DataType = types(i)
      fld.ColumnNumber = i + 1
      fld.m_UpdateKey = (i = 0)
      If i <> 1 Then fld.m_ConvType = iwiBase_Field.ConvTypeEnum.Numeric
      If types(i) = "DateTime" Then fld.m_ConvType = iwiBase_Field.ConvTypeEnum.Date : fld.m_ConvDateFormat = "YMDHNS"
    Next
    Dim m As New iwModel
    m.Input = inp
    m.Output = output
    m.m_LogFile = fn & ".log"
    output.TableAction = tableAction
    output.RecordAction = rec
    Dim sdk As New ImportWizardSDK
    IW_Quiet = True
    Try
      sdk.m_model = m
      sdk.Import_Run()
      Return String.Join(vbLf, sdk.Import_Messages.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Message"))))
    Finally
      IW_Quiet = False
      File.Delete(fn)
      File.Delete(fn & ".log")
    End Try
  End Function

  ''' <summary>The table's rows as "id,name,amount;" ordered by id, read through ODBC.</summary>
  Private Shared Function Rows(odbc As String, table As String) As String
    Using con As New Odbc.OdbcConnection(odbc)
      con.Open()
      Dim s As String = ""
      Using r = New Odbc.OdbcCommand("SELECT * FROM " & table & " ORDER BY 1", con).ExecuteReader
        Do While r.Read
          s &= String.Format(Globalization.CultureInfo.InvariantCulture, "{0},{1},{2};", r(0), r(1), r(2))
        Loop
      End Using
      Return s
    End Using
  End Function

  ''' <summary>
  ''' Runs show, which opens a modal form of type T; once it is up, act reads it and it is closed.
  ''' </summary>
  Private Shared Sub OnModal(Of T As Form)(show As Action, act As Action(Of T))
    Dim tmr As New Timer With {.Interval = 300}
    AddHandler tmr.Tick, Sub()
                           Dim f As T = Application.OpenForms.OfType(Of T).FirstOrDefault
                           If f Is Nothing Then Return
                           tmr.Stop()
                           Try
                             act(f)
                           Finally
                             f.Close()
                           End Try
                         End Sub
    tmr.Start()
    Try
      show()
    Finally
      tmr.Stop()
    End Try
  End Sub

  ''' <summary>
  ''' Drop and insert, update by the key, append, empty, and ConfirmDrop (refused when quiet), each
  ''' read back from the table; then the table viewer shows the rows.
  ''' </summary>
  Private Shared Sub ImportActions(o As iwoBase, odbc As String, table As String)
    Dim log As String = RunImport(o, "1,Alice,10.5" & vbLf & "2,Bob,20" & vbLf & "3,Carol,7.25" & vbLf, iwoBase.iwTableActionEnum.Drop)
    Assert.True("1,Alice,10.5;2,Bob,20;3,Carol,7.25;" = Rows(odbc, table), log)
    log = RunImport(o, "2,Bobby,21" & vbLf, iwoBase.iwTableActionEnum.Append, iwoBase.iwRecordActionEnum.Update)
    Assert.True("1,Alice,10.5;2,Bobby,21;3,Carol,7.25;" = Rows(odbc, table), log)
    RunImport(o, "4,Dan,1" & vbLf, iwoBase.iwTableActionEnum.Append)
    Assert.Equal("1,Alice,10.5;2,Bobby,21;3,Carol,7.25;4,Dan,1;", Rows(odbc, table))
    RunImport(o, "5,Eve,2" & vbLf & "6,Fay,3" & vbLf, iwoBase.iwTableActionEnum.Empty)
    Assert.Equal("5,Eve,2;6,Fay,3;", Rows(odbc, table))
    Assert.Contains(g_Text("errConfirmDel"), RunImport(o, "7,Gus,4" & vbLf, iwoBase.iwTableActionEnum.ConfirmDrop))
    Assert.Equal("5,Eve,2;6,Fay,3;", Rows(odbc, table))

    Dim shown As String = Nothing
    IW_Quiet = True
    Try
      OnModal(Of frmTableViewer)(AddressOf o.Dialog_ViewTable,
                                 Sub(f) shown = String.Join(";", f.Controls.OfType(Of DataGridView).First.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(1).Value)))
    Finally
      IW_Quiet = False
    End Try
    Assert.Equal("Eve;Fay", shown)
  End Sub

  <Fact>
  Public Sub MysqlOutputImportsAndUpdates()
    Dim o As New iwoDbMysql
    o.SetDefaults("t_mysql")
    o.m_Server = "127.0.0.1" : o.m_Username = "iwtest" : o.m_Password = "iwtest" : o.m_Database = "iwtest"
    ImportActions(o, MariaOdbc, "t_mysql")
  End Sub

  <Fact>
  Public Sub PostgresOutputImportsAndUpdates()
    Dim o As New iwoDbPostgres
    o.SetDefaults("t_pg")
    o.m_Username = "iwtest" : o.m_Password = "iwtest" : o.m_Database = "iwtest"
    ImportActions(o, PgOdbc, "t_pg")
    ' A new table's DateTime column keeps the time of day.
    o.m_TableName = "t_pg_date"
    Dim log As String = RunImport(o, "1,Alice,2024-03-01 13:45:10" & vbLf, iwoBase.iwTableActionEnum.Drop, thirdType:="DateTime")
    Dim stored As String = Rows(PgOdbc, "t_pg_date")
    Assert.True("1,Alice,03/01/2024 13:45:10;" = stored, log & vbLf & stored)
  End Sub

  <Fact>
  Public Sub OdbcOutputImportsAndUpdates()
    Dim o As New iwoDbOdbc
    o.SetDefaults("t_odbc")
    o.m_ConnectString = MariaOdbc
    ImportActions(o, MariaOdbc, "t_odbc")
  End Sub

  ''' <summary>
  ''' The grid's Table Name list: painting it (the converter's values) fetches nothing; the output's
  ''' handler lists the tables of the connect string's database, MariaDB and PostgreSQL through
  ''' unixODBC, without system tables.
  ''' </summary>
  <Fact>
  Public Sub OdbcTableNameListHoldsTheDatabasesTables()
    For Each cs As String In {MariaOdbc, PgOdbc}
      Using con As New Odbc.OdbcConnection(cs)
        con.Open()
        Call New Odbc.OdbcCommand("CREATE TABLE IF NOT EXISTS t_list (a INT)", con).ExecuteNonQuery()
      End Using
      Dim o As New iwoDbOdbc
      o.SetDefaults("t")
      o.m_ConnectString = cs
      Dim ps As PropertySpec = o.PropertyBag("TableName")
      Assert.Empty(ps.m_Converter.GetStandardValues())
      o.PropGrid_EventHandlerGetTableNames(ps)
      Dim names() As String = ps.m_Converter.GetStandardValues().Cast(Of String).ToArray
      Assert.Contains("t_list", names)
      Assert.DoesNotContain("pg_type", names)
      Assert.DoesNotContain("TABLES", names)
    Next
  End Sub

  <Fact>
  Public Sub OdbcDialogListsDriversAndTestsConnection()
    Dim drivers As String = "", good As String = "", bad As String = ""
    OnModal(Of frmOdbcConnectString)(Sub() Assert.False(frmOdbcConnectString.Dialog(New iwoDbOdbc)),
                                     Sub(f)
                                       drivers = String.Join("|", f.txtPrefix.Items.Cast(Of Object))
                                       f.txtConnectString.Text = MariaOdbc
                                       f.cmdTestConnect.PerformClick()
                                       good = f.txtConnectStatus.Text
                                       f.txtConnectString.Text = Replace(MariaOdbc, "Pwd=iwtest", "Pwd=wrong")
                                       f.cmdTestConnect.PerformClick()
                                       bad = f.txtConnectStatus.Text
                                     End Sub)
    Assert.Contains("DRIVER={MariaDB Unicode}", drivers)
    Assert.Contains("DRIVER={PostgreSQL Unicode}", drivers)
    Assert.StartsWith("Connection Status: OK", good)
    Assert.StartsWith("Connection Status: FAILED", bad)
  End Sub

  <Fact>
  Public Sub SqlServerAndOracleEndInTheirConnectError()
    Dim sql As New iwoDbSql
    sql.SetDefaults("t")
    sql.m_Server = "127.0.0.1" : sql.m_TrustedConnection = False : sql.m_Username = "sa" : sql.m_Database = "iwtest"
    sql.m_ConnectStringPost = "Connect Timeout=2;"
    Dim ora As New iwoDbOracle
    ora.SetDefaults("t")
    ora.m_Username = "iwtest" : ora.m_Database = "127.0.0.1/iwtest"
    For Each o As iwoBase In {sql, ora}
      Dim log As String = RunImport(o, "1,Alice,10.5" & vbLf, iwoBase.iwTableActionEnum.Drop)
      Assert.True(log.Contains(vbLf & g_Text("errDbConnect") & " "), log)
    Next
  End Sub

End Class
