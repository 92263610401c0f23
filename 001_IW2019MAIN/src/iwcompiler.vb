Imports System.CodeDom.Compiler
Imports Microsoft.VisualBasic
Imports System.Reflection
Imports ImportWizard2019

''' <summary>
''' Builds one in-memory class from field accessors, helper functions and user-supplied function
''' sources. It compiles that class with the Visual Basic CodeDom provider and maps compiler errors
''' back to the function that caused them.
''' </summary>
Friend Class iwCompiler
    ''' <summary>
    ''' One registered source snippet. errmsg is reset on each Compile and filled when the compiler
    ''' reports an error inside this snippet; tag is caller data stored as given.
    ''' </summary>
    Friend Class clsFuncSource
        Friend source As String
        Friend errmsg As String
        Friend tag As Object
    End Class

    ''' <summary>
    ''' The array index doubles as the function's marker number in the generated source; the array
    ''' is Nothing until the first AddFunction.
    ''' </summary>
    Friend m_funcsource() As clsFuncSource

    ''' <summary>
    ''' Grows the array by one and returns the new index, starting at 0; callers keep this index to
    ''' find the entry's errmsg after Compile.
    ''' </summary>
    Friend Function AddFunction(ByVal sourcecode As String, ByVal tag As Object) As Integer
        Dim i As Integer
        If (m_funcsource Is Nothing) Then
            i = 0
        Else
            i = m_funcsource.Length
        End If
        ReDim Preserve m_funcsource(i)

        m_funcsource(i) = New clsFuncSource
        m_funcsource(i).source = sourcecode
        m_funcsource(i).tag = tag
        Return i
    End Function

    ''' <summary>
    ''' Joins every non-Nothing errmsg with "; " behind a prefix, or returns Nothing when there are
    ''' no errors or no functions; it is meaningful only after Compile.
    ''' </summary>
    Friend Function ErrorString() As String
        If (m_funcsource Is Nothing) Then Return Nothing

        Dim sce As clsFuncSource
        Dim s As String = ""

        For Each sce In m_funcsource
            If (sce.errmsg Is Nothing = False) Then
                s = s & sce.errmsg & "; "
            End If
        Next
        If (s <> "") Then
            Return "Compile Error(s): " & s
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an instance of the generated class with each _m_ field bound to its field object.
    ''' When compilation fails it returns Nothing, and the errors are left in the entries' errmsg
    ''' and reported by ErrorString.
    ''' </summary>
    Friend Function Compile(ByVal flds() As iwoBase_Field) As Object

        Dim FuncHead As String = ""
        FuncHead = FuncHead & "Imports Microsoft.VisualBasic" & vbCrLf
        FuncHead = FuncHead & "Public Class iwCompiled" & vbCrLf

        Dim fld As iwoBase_Field
        ' Each field gets a public backing field and a bracketed accessor of the same script name.
        ' The accessor reads .Data late-bound at call time, so later changes to the field object's
        ' data are seen, and DBNull comes back as "".
        For Each fld In flds
            FuncHead = FuncHead & "Public _m_" & fld.ScriptFieldName & " as Object" & vbCrLf
            FuncHead = FuncHead & "Public Function [" & fld.ScriptFieldName & "]() as Object" & vbCrLf
            FuncHead = FuncHead & "    Return IIf(IsDbNull(_m_" & fld.ScriptFieldName & ".Data), """", _m_" & fld.ScriptFieldName & ".Data)" & vbCrLf
            FuncHead = FuncHead & "End Function" & vbCrLf
        Next
        ' IsNull and IfNull treat both DBNull and an empty string as null; for example, IfNull("",
        ' 0) returns 0.
        FuncHead = FuncHead & "Public Function IsNull(ByVal obj as Object) as Boolean" & vbCrLf
        FuncHead = FuncHead & "    Return IsDbNull(obj) OrElse (obj = """")" & vbCrLf
        FuncHead = FuncHead & "End Function" & vbCrLf
        FuncHead = FuncHead & "Public Function IfNull(ByVal obj as Object,ByVal value as Object) as Object" & vbCrLf
        FuncHead = FuncHead & "    Return IIf(IsDbNull(obj) OrElse (obj = """"), value, obj)" & vbCrLf
        FuncHead = FuncHead & "End Function" & vbCrLf
        ' Anon replaces each letter with a random letter of the same case and each digit with a
        ' random digit, keeping all other characters. With seed "random" the generator is
        ' timer-seeded. Otherwise Rnd(-1) resets it and Randomize gets a number built from seed &
        ' value, so equal inputs give equal output.
        FuncHead = FuncHead & "Public Function Anon(ByVal val As Object, Optional seed As Object = """") As Object" & vbCrLf
        FuncHead = FuncHead & "    Try" & vbCrLf
        FuncHead = FuncHead & "        If (val Is Nothing or IsDbNull(val)) Then return val" & vbCrLf
        FuncHead = FuncHead & "        Dim s As String = val.ToString()" & vbCrLf
        FuncHead = FuncHead & "        Dim s2 As String = """"" & vbCrLf
        FuncHead = FuncHead & "        If seed Is Nothing Then seed = """"" & vbCrLf
        FuncHead = FuncHead & "        Dim sd As String = seed.ToString()" & vbCrLf
        FuncHead = FuncHead & "        If sd = ""random"" Then" & vbCrLf
        FuncHead = FuncHead & "            Randomize()" & vbCrLf
        FuncHead = FuncHead & "        Else" & vbCrLf
        FuncHead = FuncHead & "            sd &= s" & vbCrLf
        FuncHead = FuncHead & "            Dim d As Double = Rnd(-1)" & vbCrLf
        ' For seed "" and value "ab", d = 2 + 1*97 + 2*98 = 295.
        FuncHead = FuncHead & "            d = sd.Length" & vbCrLf
        FuncHead = FuncHead & "            For i As Integer = 0 To sd.Length - 1" & vbCrLf
        FuncHead = FuncHead & "                d += (i + 1) * AscW(sd(i))" & vbCrLf
        FuncHead = FuncHead & "            Next" & vbCrLf
        FuncHead = FuncHead & "            Randomize(d)" & vbCrLf
        FuncHead = FuncHead & "        End If" & vbCrLf
        FuncHead = FuncHead & "        For i As Integer = 0 To s.Length - 1" & vbCrLf
        FuncHead = FuncHead & "            Dim c As Char = s(i)" & vbCrLf
        FuncHead = FuncHead & "            If Char.IsLetter(s(i)) Then" & vbCrLf
        FuncHead = FuncHead & "                If Char.IsLower(s(i)) Then" & vbCrLf
        FuncHead = FuncHead & "                    s2 &= Chr(97 + Int(Rnd() * 26)) 'a-z" & vbCrLf
        FuncHead = FuncHead & "                Else" & vbCrLf
        FuncHead = FuncHead & "                    s2 &= Chr(65 + Int(Rnd() * 26)) 'A-Z" & vbCrLf
        FuncHead = FuncHead & "                End If" & vbCrLf
        FuncHead = FuncHead & "            ElseIf Char.IsNumber(s(i)) Then" & vbCrLf
        FuncHead = FuncHead & "                s2 &= Chr(48 + Int(Rnd() * 10)) '0-9" & vbCrLf
        FuncHead = FuncHead & "            Else" & vbCrLf
        FuncHead = FuncHead & "                s2 &= s(i)" & vbCrLf
        FuncHead = FuncHead & "            End If" & vbCrLf
        FuncHead = FuncHead & "        Next" & vbCrLf
        FuncHead = FuncHead & "        Return s2" & vbCrLf
        ' Any exception returns the input unchanged.
        FuncHead = FuncHead & "    Catch" & vbCrLf
        FuncHead = FuncHead & "    End Try" & vbCrLf
        FuncHead = FuncHead & "    Return val" & vbCrLf
        FuncHead = FuncHead & "End Function" & vbCrLf

        Dim linenumber As Integer = -1

        ' Marker lines "'!!>>>n" follow the helper section (n = -1) and each function source (n =
        ' its array index, counting from 0 like AddFunction). Error lines are mapped back by
        ' scanning forward to the next marker.
        FuncHead = FuncHead & vbCrLf & "'!!>>>" & linenumber & vbCrLf
        Dim f As clsFuncSource

        If (Not m_funcsource Is Nothing) Then
            For Each f In m_funcsource
                ' Clears any message left by an earlier compile, so ErrorString reports only this
                ' run.
                f.errmsg = Nothing
                FuncHead = FuncHead & f.source

                linenumber = linenumber + 1 'The line(s) will not line up for source with multiple lines
                FuncHead = FuncHead & vbCrLf & "'!!>>>" & linenumber & vbCrLf
            Next
        End If
        FuncHead = FuncHead & "End Class" & vbCrLf

        Dim compilerParams As New CompilerParameters

        '' Set the various parameters on the CompilerParameters object. 
        compilerParams.GenerateInMemory = True
        compilerParams.TreatWarningsAsErrors = False
        compilerParams.WarningLevel = 4
        Dim references As String() = New String() {"System.dll", "Microsoft.VisualBasic.dll"}
        compilerParams.ReferencedAssemblies.AddRange(references)

        '' Create an instance of the VisualBasic CodeDomProvider.
        Dim provider As New VBCodeProvider
        Dim compiler As ICodeCompiler

        ' Create an instance of the VisualBasic compiler.
        compiler = provider.CreateCompiler()

        Dim compilerResults As CompilerResults = compiler.CompileAssemblyFromSource(compilerParams, FuncHead)

        If (compilerResults.Errors.Count > 0) Then

            ' Splitting on vbCrLf lines the text up with the compiler's line numbers; ce.Line is
            ' 1-based, hence the -1 below.
            Dim srclines() As String = Split(FuncHead, vbCrLf)

            Dim s As String
            Dim fi As Integer
            For Each ce As CompilerError In compilerResults.Errors
                Try
                    Dim ln As Integer = ce.Line - 1
                    ' Scans down from the error line to the first marker, whose number is the
                    ' function index. An error in the helper section reaches marker -1, and a
                    ' failed scan or parse also gives -1.
                    While Left(srclines(ln), 6) <> "'!!>>>"
                        ln = ln + 1
                    End While
                    fi = CInt(Mid(srclines(ln), 7))
                Catch ex As Exception
                    fi = -1
                End Try

                Try
                    s = srclines(ce.Line - 1)
                    ' If the source line carries a "'//" comment, the text after the first one
                    ' names the location; otherwise the out-of-range index falls back to the line
                    ' number.
                    Dim srca() As String = Split(s, "'//")
                    s = " in " & srca(1)
                Catch ex As Exception
                    s = " on Line " & ce.Line
                End Try
                ' An index of -1 or one beyond the array throws, so the message is stored on a new
                ' entry with no source, which ErrorString still reports.
                Try
                    m_funcsource(fi).errmsg = ce.ErrorText & s
                Catch ex As Exception
                    Dim fa As Integer = Me.AddFunction(Nothing, Nothing)
                    m_funcsource(fa).errmsg = ce.ErrorText & s
                End Try
            Next
            ' With compile errors nothing is instantiated.
            Return Nothing
        End If

        '' Creates an instance of the compiled class.
        Dim myObject As Object = compilerResults.CompiledAssembly.CreateInstance("iwCompiled")

        ' Binds each field object through reflection after instantiation; the names must match the
        ' _m_ fields generated above.
        For Each fld In flds
            SetField(myObject, "_m_" & fld.ScriptFieldName, fld)
        Next

        Return myObject
    End Function

    ''' <summary>
    ''' Compiles a complete source text and creates classname from it. On compile errors it returns
    ''' Nothing with errmsg listing each error. If the compiler itself throws, it shows a message
    ''' box and returns Nothing, leaving errmsg untouched. On success errmsg becomes Nothing, and
    ''' the result is Nothing if classname is not in the assembly.
    ''' </summary>
    Private Function Compiler_GetClassInstance(ByVal sourcecode As String, ByVal classname As String, ByRef errmsg As String) As Object
        Dim compilerParams As New CompilerParameters

        '' Set the various parameters on the CompilerParameters object. 
        compilerParams.GenerateInMemory = True
        compilerParams.TreatWarningsAsErrors = False
        compilerParams.WarningLevel = 4
        Dim references As String() = New String() {"System.dll", "Microsoft.VisualBasic.dll"}
        compilerParams.ReferencedAssemblies.AddRange(references)

        Dim provider As VBCodeProvider
        Dim compiler As ICodeCompiler
        Dim compilerResults As CompilerResults

        Try
            '' Create an instance of the VisualBasic CodeDomProvider.
            provider = New VBCodeProvider

            ' Create an instance of the VisualBasic compiler.
            compiler = provider.CreateCompiler()

            '' Invoke compilation.
            compilerResults = compiler.CompileAssemblyFromSource(compilerParams, sourcecode)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return Nothing
        End Try

        If (compilerResults.Errors.Count > 0) Then

            Dim srclines() As String = Split(sourcecode, vbCrLf)
            Dim s As String
            errmsg = "Formula compile error(s): "
            For Each ce As CompilerError In compilerResults.Errors
                Try
                    s = srclines(ce.Line - 1)
                    Dim srca() As String = Split(s, "'//")
                    s = "in " & srca(1)
                Catch ex As Exception
                    s = "on Line " & ce.Line
                End Try
                errmsg = errmsg & ce.ErrorText & " " & s & "; "
            Next
            Return Nothing
        End If

        '' Clear the error message for the caller.
        errmsg = Nothing

        '' Creates an instance of the compiled class.
        Return compilerResults.CompiledAssembly.CreateInstance(classname)
    End Function
    ''' <summary>
    ''' Calls a public parameterless instance method by name. A Nothing instance gives Nothing, and
    ''' any exception, such as a missing method or an error inside it, comes back as a string
    ''' starting "ERROR: " instead of being thrown.
    ''' </summary>
    Friend Shared Function ExecuteFunction(ByVal instance As Object, ByVal functionname As String) As Object
        If (instance Is Nothing) Then
            Return Nothing
        End If
        Try
            Return instance.GetType().InvokeMember(functionname, BindingFlags.Instance Or BindingFlags.InvokeMethod Or BindingFlags.Public, Nothing, instance, Nothing)
        Catch ex As Exception
            Return "ERROR: " & ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Assigns a public instance field by name through reflection. A Nothing instance is ignored,
    ''' and failures are shown to the user through IW_MsgBx rather than thrown.
    ''' </summary>
    Friend Shared Sub SetField(ByVal instance As Object, ByVal fieldname As String, ByRef value As Object)
        If (instance Is Nothing) Then Return
        Try
            Dim vv(0) As Object
            vv(0) = value
            instance.GetType().InvokeMember(fieldname, BindingFlags.Instance Or BindingFlags.SetField Or BindingFlags.Public, Nothing, instance, vv)
        Catch ex As Exception
            IW_MsgBx(ex.ToString, 0, 0, "", -1)
        End Try
    End Sub
End Class
