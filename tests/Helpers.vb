Imports System.Reflection
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Answers the dialogs that the code under test shows, as a user would, and reaches its private parts.</summary>
Friend Module Helpers

    Public ReadOnly Calculator As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VELVILIX_Hydrocad_Calculator.xls")

    Function Report(name As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name)
    End Function

    ''' <summary>Once a form that fits shows, runs the answer on it (from the dialog's own message loop).</summary>
    Sub AnswerForm(fits As Func(Of Form, Boolean), answer As Action(Of Form))
        Dim timer As New Timer With {.Interval = 20}
        AddHandler timer.Tick, Sub()
                                   Dim shown As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso fits(f))
                                   If shown Is Nothing Then Exit Sub
                                   timer.Dispose()
                                   answer(shown)
                               End Sub
        timer.Start()
    End Sub

    Sub Answer(Of T As Form)(answer As Action(Of T))
        AnswerForm(Function(f) TypeOf f Is T, Sub(f) answer(DirectCast(f, T)))
    End Sub

    ''' <summary>Closes the next message box, and adds its text to the list.</summary>
    Sub CloseMessage(texts As List(Of String))
        AnswerForm(Function(f) f.GetType().Name = "MessageBoxForm",
               Sub(f)
                   texts.Add(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                   f.Close()
               End Sub)
    End Sub

    ''' <summary>Types the path into the file dialog and clicks Ok.</summary>
    Sub Pick(path As String)
        Answer(Of frmOpenExcelFile)(Sub(f)
                                        f.txtExcelFile.Text = path
                                        f.cmdOk.PerformClick()
                                    End Sub)
    End Sub

    Sub PickReport(path As String)
        Answer(Of frmOpenHydrocadFile)(Sub(f)
                                           f.txtExcelFile.Text = path
                                           f.cmdOk.PerformClick()
                                       End Sub)
    End Sub

    Function GetPrivate(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>The plug-in as a drawing holds it once a workbook has been loaded.</summary>
    Function PlugInWith(excel As clsReadExcel) As velteza.velteza
        Dim plugIn As New velteza.velteza
        GetType(velteza.velteza).GetField("ExcelSettings", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(plugIn, excel)
        Return plugIn
    End Function

    Function Values(rb As ResultBuffer) As Object()
        Return rb.AsArray().Select(Function(v) v.Value).ToArray()
    End Function

    ''' <summary>A list as LISP hands it back to a function: its values inside one pair of brackets.</summary>
    Function AsArgument(list As ResultBuffer) As ResultBuffer
        Dim rb As New ResultBuffer
        rb.Add(New TypedValue(LispDataType.ListBegin, -1))
        ceResultBuffer.AddResultBufferToResult(rb, list)
        rb.Add(New TypedValue(LispDataType.ListEnd, -1))
        Return rb
    End Function

End Module
