' Exposes chamber-layout figures from an Excel workbook to AutoCAD LISP. velvilix_ReadExcelFile or
' VelvilixHydrocad first runs a registry registration check, then creates a clsReadExcel and
' stores it in ExcelSettings. The velvilix_* getters wrap single properties of that object in
' ResultBuffers, and velvilix_CloseExcel closes it. The loaders, getters and most other members
' are instance methods, so AutoCAD keeps a separate velteza object, and its own ExcelSettings, for
' each drawing. GetVelvilixHydrocad and the About and test functions never touch the workbook.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class velteza

    ''' <summary>
    ''' Set only by velvilix_ReadExcelFile and VelvilixHydrocad. Every getter below reads it without a
    ''' check, so one of those must have returned 1 earlier in the same drawing. It keeps pointing
    ''' at the last instance even after a failed load.
    ''' </summary>
    Private ExcelSettings As clsReadExcel

    ''' <summary>
    ''' Being Shared, this function does not use the per-drawing instance and cannot reach
    ''' ExcelSettings.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("show_ribbon")>
    Public Shared Sub HideShowHomeTabInCurrentWorkspace(args As ResultBuffer)

        Dim MenuFileName As String = DirectCast(Acad.GetSystemVariable("MENUNAME"), String)
        Dim WorkspaceCurrent As String = DirectCast(Acad.GetSystemVariable("WSCURRENT"), String)
    End Sub
    ''' <summary>
    ''' Returns 1 when a workbook was loaded and passed CheckValidity. It returns 0 when
    ''' registration is declined, the file dialog is cancelled, the chosen path does not exist or
    ''' the workbook is invalid. A missing file gives no message here, unlike the HydroCAD path.
    ''' </summary>
    <LispFunction("velvilix_ReadExcelFile")>
    Public Function velvilix_ReadExcelFile(ByVal args As ResultBuffer) As Integer

        'set the default value
        Dim successReadValue As Integer = 1

        'check registered status
        Dim registration As String = TryGetRegistryString("Software\VelteZa", "registrationcomplete")
        ' Only the exact text "2.5" counts as registered; any other value opens the registration
        ' dialog, and the load continues only if that dialog reports completion.
        If registration <> "2.5" Then
            Dim RegisterForm As frmRegisterEnter
            RegisterForm = New frmRegisterEnter
            RegisterForm.ShowDialog()
            If RegisterForm.WasRegistrationCompleted = False Then
                successReadValue = 0
                Return successReadValue
            End If
        End If

        'open the excel file
        Dim ExcelFileForm As New frmOpenExcelFile
        ' ShowModalDialog parents the form to the AutoCAD main window, so the drawing cannot be
        ' used until it closes.
        Application.ShowModalDialog(ExcelFileForm)
        ' The comparison is exact and case-sensitive; any ReturnValue other than "CANCEL" falls
        ' through to the path check.
        If ExcelFileForm.ReturnValue = "CANCEL" Then
            ExcelFileForm.Dispose()
            successReadValue = 0
            Return successReadValue
        End If
        ' The path is read from the form's text box after the dialog has closed, which works
        ' because the form object is not disposed until the next lines.
        Dim sFileName As String = ExcelFileForm.txtExcelFile.Text
        If IO.File.Exists(sFileName) = False Then
            'file does not exist
            ExcelFileForm.Dispose()
            successReadValue = 0
            Return successReadValue
        End If

        ExcelFileForm.Dispose()
        ExcelFileForm.Close()

        'create new clase instance
        ExcelSettings = New clsReadExcel(sFileName)
        ' CheckValidity must run before IsValid is read. ExcelSettings already holds the new
        ' instance at this point, even if validation fails.
        ExcelSettings.CheckValidity()
        If ExcelSettings.IsValid = False Then
            ' The rejected workbook is closed, as on the HydroCAD path.
            ExcelSettings.CloseExcel()
            successReadValue = 0
            Return successReadValue
        End If

        Return successReadValue
    End Function

    ''' <summary>
    ''' Builds a list of label/value lines for frmAbout: two registration lines, then every text
    ''' argument passed from LISP.
    ''' </summary>
    <LispFunction("Velvilix_net_About")>
    Public Sub Velvilix_net_About(args As ResultBuffer)

        ' LISP passes no buffer when the function is called without arguments.
        Dim n As Integer = If(args Is Nothing, -1, args.AsArray.Length - 1)
        Dim i As Integer = 0
        Dim strAbout As New ArrayList

        'registration code
        Dim registration As String = TryGetRegistryString("Software\VelteZa", "registrationcomplete")
        ' Both branches add exactly two entries, so the caller's extra lines always start at
        ' position 2 of the list.
        If registration = "2.5" Then
            'try to get registered email address
            Dim sTmpEmailStored As String = TryGetRegistryString("Software\VelteZa", "email")
            strAbout.Add("Registered To")
            strAbout.Add(sTmpEmailStored)
            Dim sTmpRegistrationCodeStored As String = TryGetRegistryString("Software\VelteZa", "registration")
            strAbout.Add("Registration Code")
            strAbout.Add(sTmpRegistrationCodeStored)
        Else
            strAbout.Add("This has not been registered.")
            strAbout.Add("")
        End If

        While i <= n
            ' Non-text arguments such as numbers or points are skipped silently rather than
            ' converted.
            If args.AsArray(i).TypeCode = LispDataType.Text Then
                strAbout.Add(args.AsArray(i).Value)
            End If
            i += 1
        End While


        ' Uses the plain ShowDialog rather than AutoCAD's ShowModalDialog, and disposes the form
        ' once it closes.
        Dim AboutForm As New frmAbout
        AboutForm.Info(strAbout)
        AboutForm.ShowDialog()
        AboutForm.Dispose()

    End Sub
    <LispFunction("testemail")>
    Public Function testemail(args As ResultBuffer) As ResultBuffer
        ' Opens the email registration form and returns Nothing, which LISP receives as nil.
        Dim MyForm As New frmRegisterEmail
        MyForm.ShowDialog()
        Return Nothing
    End Function
    ''' <summary>
    ''' Loads the workbook named VELVILIX_Hydrocad_Calculator.xls using totals from a HydroCAD
    ''' listing. The result codes are 1 for success and 0 for declined registration. Negative codes
    ''' mark the failing step: -1 the search threw, -2 nothing was found, -3 the path is missing, -4
    ''' SetExcel failed, and -5 the workbook is invalid.
    ''' </summary>
    <LispFunction("VelvilixHydrocad")>
    Public Function VelvilixHydrocad(args As ResultBuffer) As Integer

        ' Starts at 0, unlike velvilix_ReadExcelFile; every exit below assigns its own code, so
        ' the default is never returned.
        Dim successReadValue As Integer

        'check registered status
        Dim registration As String = TryGetRegistryString("Software\VelteZa", "registrationcomplete")
        If registration <> "2.5" Then
            Dim RegisterForm As frmRegisterEnter
            RegisterForm = New frmRegisterEnter
            RegisterForm.ShowDialog()
            If RegisterForm.WasRegistrationCompleted = False Then
                successReadValue = 0
                Return successReadValue
            End If
        End If

        'get listing
        Dim HydrocadFile As New clsHydrocadReader
        ' The listing is read before the workbook is located, so a missing workbook still costs a
        ' full read.
        HydrocadFile.doRead()

        ' The Debug dump only runs when a debugger is attached, so normal sessions skip it.
        If Debugger.IsAttached Then
            HydrocadFile.Debug()
        End If

        'find the excel file
        Dim excelFile As String
        Try
            ' Searches for the workbook name in the context of the active drawing's database. An
            ' AutoCAD runtime exception from the search is mapped to -1, and a Nothing result to
            ' -2.
            excelFile = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("VELVILIX_Hydrocad_Calculator.xls", Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

            successReadValue = -1
            Return successReadValue
        End Try

        If excelFile Is Nothing Then
            'did not find

            successReadValue = -2
            Return successReadValue
        End If

        If IO.File.Exists(excelFile) = False Then
            'file does not exist
            MsgBox("Could not find the VELVILIX_Hydrocad_Calculator.xls file. Please contact support")
            successReadValue = -3
            Return successReadValue
        End If

        ' The field is replaced before SetExcel, so after a -4 or -5 failure it still refers to
        ' the closed instance.
        ExcelSettings = New clsReadExcel(excelFile)

        If Not HydrocadFile.SetExcel(ExcelSettings) Then
            'not able to set the excel file totals from the hydrocad file
            ExcelSettings.CloseExcel()

            successReadValue = -4
            Return successReadValue
        End If

        ' Validity is checked only after SetExcel has set the HydroCAD totals, so it reflects the
        ' workbook with those totals applied.
        ExcelSettings.CheckValidity()
        If Not ExcelSettings.IsValid Then
            ExcelSettings.CloseExcel()

            successReadValue = -5
            Return successReadValue
        End If


        successReadValue = 1
        Return successReadValue

    End Function
    ''' <summary>
    ''' Runs the same registration check and listing read, but returns SetLisp's buffer straight to
    ''' LISP. It never loads a workbook or changes ExcelSettings, and returns nil when registration
    ''' is declined.
    ''' </summary>
    <LispFunction("GetVelvilixHydrocad")>
    Public Function GetVelvilixHydrocad(args As ResultBuffer) As ResultBuffer

        'check registered status
        Dim registration As String = TryGetRegistryString("Software\VelteZa", "registrationcomplete")
        If registration <> "2.5" Then
            Dim RegisterForm As frmRegisterEnter
            RegisterForm = New frmRegisterEnter
            RegisterForm.ShowDialog()
            If RegisterForm.WasRegistrationCompleted = False Then

                Return Nothing
            End If
        End If

        'get listing
        Dim HydrocadFile As New clsHydrocadReader
        HydrocadFile.doRead()

        If Debugger.IsAttached Then
            HydrocadFile.Debug()
        End If

        Return HydrocadFile.SetLisp

    End Function
    <LispFunction("velvilix_BedWidth")>
    Public Function velvilix_BedWidth(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        ' The property value is boxed as a LISP real, so LISP gets a floating-point number
        ' whatever the property's own type is.
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.BedWidth))

        Return rb
    End Function

    <LispFunction("velvilix_BedLength")>
    Public Function velvilix_BedLength(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.BedLength))

        Return rb
    End Function
    <LispFunction("velvilix_StoneDepthAbove")>
    Public Function velvilix_StoneDepthAbove(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.StoneDepthAbove))
        ' The value comes first and its unit text second, the order used by every two-item getter
        ' in this class.
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.StoneDepthAboveUnits))

        Return rb
    End Function

    <LispFunction("velvilix_StoneDepthBelow")>
    Public Function velvilix_StoneDepthBelow(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.StoneDepthBelow))
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.StoneDepthBelowUnits))

        Return rb
    End Function
    <LispFunction("velvilix_Units")>
    Public Function velvilix_units(ByVal args As ResultBuffer) As ResultBuffer
        Dim rb As New ResultBuffer
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.Units))
        Return rb
    End Function
    <LispFunction("velvilix_AdditionalStoneBorder")>
    Public Function velvilix_AdditionalStoneBorder(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.AdditionalStoneBorder))

        Return rb
    End Function
    'Retrieves and returns the total number of chambers running in the long direction
    <LispFunction("velvilix_NumberOfChambersLong")>
    Public Function velvilix_NumberOfChambersLong(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        ' Chamber counts are also sent as reals, so LISP code using them as integers must convert
        ' them itself.
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.NumberOfChambersLong))

        Return rb
    End Function

    <LispFunction("velvilix_NumberofChambersWide")>
    Public Function velvilix_NumberofChambersWide(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.NumberofChambersWide))

        Return rb
    End Function
    <LispFunction("velvilix_ChamberLength")>
    Public Function velvilix_ChamberLength(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.ChamberLength))

        Return rb
    End Function
    <LispFunction("velvilix_ChamberWidth")>
    Public Function velvilix_ChamberWidth(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.ChamberWidth))

        Return rb
    End Function
    <LispFunction("velvilix_ChamberSpacing")>
    Public Function velvilix_ChamberSpacing(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.ChamberSpacing))

        Return rb
    End Function

    <LispFunction("velvilix_ChamberLengthAdjustment")>
    Public Function velvilix_ChamberLengthAdjustment(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.ChamberLengthAdjustment))


        Return rb
    End Function

    <LispFunction("velvilix_StorageProvided")>
    Public Function velvilix_StorageProvided(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.StorageProvided))
        ' This buffer gives the storage value followed by StorageProvidedUnitOfMeasure, matching
        ' the value-then-units order of the other storage and volume getters.
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.StorageProvidedUnitOfMeasure))

        Return rb
    End Function

    <LispFunction("velvilix_StoneStorageProvided")>
    Public Function velvilix_StoneStorageProvided(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.StoneStorageProvided))
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.StoneStorageProvidedUnits))

        Return rb
    End Function

    <LispFunction("velvilix_ChamberStorageProvided")>
    Public Function velvilix_ChamberStorageProvided(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.ChamberStorageProvided))
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.ChamberStorageProvidedUnits))


        Return rb
    End Function

    <LispFunction("velvilix_ConnectorStorageProvided")>
    Public Function velvilix_ConnectorStorageProvided(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.ConnectorStorageProvided))
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.ConnectorStorageProvidedUnits))
        Return rb
    End Function

    <LispFunction("velvilix_VolumeOfField")>
    Public Function velvilix_VolumeOfField(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.VolumeOfField))
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.VolumeOfFieldUnits))

        Return rb
    End Function

    <LispFunction("velvilix_VolumeOfStone")>
    Public Function velvilix_VolumeOfStone(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.VolumeOfStone))
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.VolumeOfStoneUnits))

        Return rb
    End Function
    <LispFunction("velvilix_TypeOfSystem")>
    Public Function velvilix_TypeOfSystem(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.TypeOfSystem))


        Return rb
    End Function

    <LispFunction("velvilix_StorageRequired")>
    Public Function velvilix_StorageRequired(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.StorageRequired))
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.StorageRequiredUnitOfMeasure))

        Return rb
    End Function

    <LispFunction("velvilix_ChosenModel")>
    Public Function velvilix_ChosenModel(ByVal args As ResultBuffer) As ResultBuffer

        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.ChosenModel))

        Return rb
    End Function

    <LispFunction("velvilix_CloseExcel")>
    Public Function velvilix_CloseExcel(ByVal args As ResultBuffer) As ResultBuffer

        ' Only closes the workbook and returns nil; ExcelSettings is not cleared, so later getters
        ' still reach the closed instance.
        ExcelSettings.CloseExcel()
        Return Nothing
    End Function

    <LispFunction("velvilix_NewMaterialsListTitle")>
    Public Function velvilix_NewMaterialsListTitle(args As ResultBuffer) As ResultBuffer
        Dim rb As New ResultBuffer
        rb.Add(New TypedValue(LispDataType.Text, ExcelSettings.NewMaterialsListTitle))
        Return rb
    End Function

    ''' <summary>
    ''' NewMaterialsList is indexed (column, row); the outer loop walks dimension 2 and the inner
    ''' loop dimension 1, producing one LISP sublist per row. For an array declared (2,1) this gives
    ''' two sublists of three strings each.
    ''' </summary>
    <LispFunction("velvilix_NewMaterialsList")>
    Public Function velvilix_NewMaterialsList(args As ResultBuffer) As ResultBuffer
        Dim rb As New ResultBuffer
        Dim sdata(,) As String
        sdata = ExcelSettings.NewMaterialsList
        Dim iCrntRow As Integer
        Dim iCrntCol As Integer
        ' An array whose row dimension has upper bound -1 skips the loop and returns an empty
        ' buffer.
        For iCrntRow = 0 To UBound(sdata, 2)
            ' Each ListBegin is paired with a ListEnd after the row's cells, so the nesting stays
            ' balanced for any column count.
            rb.Add(New TypedValue(LispDataType.ListBegin, -1)) 'new row
            For iCrntCol = 0 To UBound(sdata, 1)
                rb.Add(New TypedValue(LispDataType.Text, sdata(iCrntCol, iCrntRow)))
            Next
            rb.Add(New TypedValue(LispDataType.ListEnd, -1)) 'end row
        Next
        Return rb
    End Function

    <LispFunction("velvilix_TitleScale")>
    Public Function velvilix_TitleScale(ByVal args As ResultBuffer) As ResultBuffer
        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.TitleScale))
        Return rb
    End Function

    <LispFunction("velvilix_TextDimHeight")>
    Public Function velvilix_TextDimHeight(ByVal args As ResultBuffer) As ResultBuffer
        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, ExcelSettings.TextDimHeight))
        Return rb
    End Function


    ''' <summary>
    ''' Shows the Excel check form modally, then always returns 1.0, whatever happened in the form.
    ''' </summary>
    <LispFunction("testexcel")>
    Public Function testexcel(args As ResultBuffer) As ResultBuffer
        Dim MyForm As New frmExcelCheck
        Application.ShowModalDialog(MyForm)
        MyForm.Dispose()
        MyForm.Close()


        Dim rb As New ResultBuffer()
        rb.Add(New TypedValue(LispDataType.Double, 1.0))

        Return rb
    End Function


End Class
