' The AutoCAD stand-in's command line, the start of both plug-ins: mono acad.exe <plug-in dll>.
' It does the host's part and no more: loads the plug-in, reads one LISP call a line from standard
' input, such as (name "text" 1.5 2), calls the method marked <LispFunction("name")> and prints the
' result in LISP notation.
Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Module CommandLine

    Sub Main(args() As String)
        If args.Length <> 1 Then
            Console.Error.WriteLine("usage: mono acad.exe <plug-in dll>")
            Environment.Exit(2)
        End If
        AddHandler Application.Idle, AddressOf EnableFormsOfHiddenDialogs
        Dim plugIn As Assembly = Assembly.LoadFrom(args(0))
        HostApplicationServices.PlugInFolder = IO.Path.GetDirectoryName(plugIn.Location)

        Dim functions As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        For Each type In plugIn.GetTypes()
            For Each method In type.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static)
                Dim lisp = method.GetCustomAttribute(Of LispFunctionAttribute)()
                If lisp IsNot Nothing Then functions(lisp.GlobalName) = method
            Next
        Next

        ' One instance of each class for the whole session, as a drawing keeps it.
        Dim instances As New Dictionary(Of Type, Object)
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            Dim tokens = Regex.Matches(line, """(?:[^""\\]|\\.)*""|[()]|[^\s()""]+").Cast(Of Match)().Select(Function(m) m.Value).ToList()
            If tokens.Count > 1 AndAlso tokens(0) = "(" Then
                Dim method As MethodInfo = Nothing
                If Not functions.TryGetValue(tokens(1), method) Then
                    Console.WriteLine("; error: no function definition: " & tokens(1).ToUpperInvariant())
                Else
                    Dim target As Object = Nothing
                    If Not method.IsStatic AndAlso Not instances.TryGetValue(method.DeclaringType, target) Then
                        target = Activator.CreateInstance(method.DeclaringType)
                        instances(method.DeclaringType) = target
                    End If
                    Try
                        Console.WriteLine(ToLisp(method.Invoke(target, {Arguments(tokens.Skip(2).Take(tokens.Count - 3))})))
                    Catch ex As TargetInvocationException
                        Console.WriteLine("; error: " & ex.InnerException.Message)
                    End Try
                End If
            End If
            line = Console.ReadLine()
        End While
    End Sub

    ''' <summary>
    ''' Mono's WinForms gives back the forms that a dialog disabled only when the dialog closes, not when
    ''' it hides, which is how the plug-ins' dialogs end; so the host gives them back once it is hidden.
    ''' </summary>
    Private Sub EnableFormsOfHiddenDialogs(sender As Object, e As EventArgs)
        Dim dialogs As ArrayList = GetType(Form).GetField("modal_dialogs", BindingFlags.NonPublic Or BindingFlags.Static)?.GetValue(Nothing)
        If dialogs Is Nothing Then Exit Sub
        For Each dialog As Form In dialogs.ToArray()
            If Not dialog.Visible Then
                Dim disabled As ArrayList = GetType(Form).GetField("disabled_by_showdialog", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)
                For Each form As Form In disabled
                    form.Enabled = True
                Next
                disabled.Clear()
                dialogs.Remove(dialog)
            End If
        Next
    End Sub

    ''' <summary>The call's arguments as LISP hands them on: strings, integers, reals, nil, T and lists; no arguments give Nothing.</summary>
    Private Function Arguments(tokens As IEnumerable(Of String)) As ResultBuffer
        If Not tokens.Any() Then Return Nothing
        Dim args As New ResultBuffer
        For Each token In tokens
            Dim number As Double
            If token = "(" Then
                args.Add(New TypedValue(LispDataType.ListBegin, -1))
            ElseIf token = ")" Then
                args.Add(New TypedValue(LispDataType.ListEnd, -1))
            ElseIf token.StartsWith("""") Then
                args.Add(New TypedValue(LispDataType.Text, Regex.Unescape(token.Substring(1, token.Length - 2))))
            ElseIf Regex.IsMatch(token, "^[-+]?\d+$") Then
                args.Add(New TypedValue(LispDataType.Int16, Short.Parse(token, CultureInfo.InvariantCulture)))
            ElseIf Double.TryParse(token, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
                args.Add(New TypedValue(LispDataType.Double, number))
            ElseIf token.ToUpperInvariant() = "T" Then
                args.Add(New TypedValue(LispDataType.T_atom, True))
            Else
                args.Add(New TypedValue(LispDataType.Nil, Nothing))
            End If
        Next
        Return args
    End Function

    ''' <summary>A result as LISP prints it: nil, 1, 1.5, "text" or a list of these.</summary>
    Private Function ToLisp(result As Object) As String
        If TypeOf result Is ResultBuffer Then
            Dim text As String = ""
            For Each value In DirectCast(result, ResultBuffer).AsArray()
                Select Case value.TypeCode
                    Case LispDataType.ListBegin
                        text &= "("
                        Continue For
                    Case LispDataType.ListEnd
                        text = text.TrimEnd() & ")"
                    Case LispDataType.Nil
                        text &= "nil"
                    Case LispDataType.T_atom
                        text &= "T"
                    Case LispDataType.Point3d
                        Dim point As Autodesk.AutoCAD.Geometry.Point3d = value.Value
                        text &= "(" & ToLisp(point.X) & " " & ToLisp(point.Y) & " " & ToLisp(point.Z) & ")"
                    Case Else
                        text &= ToLisp(value.Value)
                End Select
                text &= " "
            Next
            Return If(text = "", "nil", "(" & text.TrimEnd() & ")")
        ElseIf result Is Nothing Then
            Return "nil"
        ElseIf TypeOf result Is String Then
            Return """" & result.ToString().Replace("\", "\\").Replace("""", "\""") & """"
        ElseIf TypeOf result Is Double Then
            Return DirectCast(result, Double).ToString("0.0##############", CultureInfo.InvariantCulture)
        Else
            Return Convert.ToString(result, CultureInfo.InvariantCulture)
        End If
    End Function

End Module
