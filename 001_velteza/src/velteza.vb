Imports System.IO

''' <summary>
''' Groups the add-in's LISP entry points. The loaders velvilix_ReadExcelFile and VelvilixHydrocad
''' first check the registry registration state. They then open and validate a workbook into the
''' ExcelSettings field. Each velvilix_ getter wraps one workbook property in a ResultBuffer, and
''' velvilix_CloseExcel closes the workbook. Every entry point except show_ribbon is an instance
''' method, so a getter sees a workbook only when it runs on the same instance that ran the loader.
''' </summary>
Public Class velteza
    ''' <summary>
    ''' Holds the workbook opened by velvilix_ReadExcelFile or VelvilixHydrocad. Every velvilix_ getter
    ''' below reads from it, so one of those two must have returned 1 before any getter is called.
    ''' </summary>
    Private ExcelSettings As clsReadExcel

    ''' <summary>
    ''' Because this entry point is Shared, it never touches the ExcelSettings field. It reads the
    ''' MENUNAME and WSCURRENT system variables into locals and returns nothing, so LISP receives
    ''' nil.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("show_ribbon")> _
    Public Shared Sub HideShowHomeTabInCurrentWorkspace(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
        ' Check the current Workspace
        Dim currentMenuName As String
        Dim currentWorkSpace As String
        ' DirectCast works here only because both system variables hold strings. A value of
        ' another type would throw InvalidCastException rather than be converted.
        currentMenuName = DirectCast(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("MENUNAME"), String)
        currentWorkSpace = DirectCast(Autodesk.AutoCAD.ApplicationServices.Application.GetSystemVariable("WSCURRENT"), String)
    End Sub
    
    ''' <summary>
    ''' The steps run in a fixed order: registration, file choice, opening, then validation. An
    ''' unregistered user who does not complete the form therefore never reaches the file dialog,
    ''' and no workbook is opened. A result of 1 means a valid workbook is now held in
    ''' ExcelSettings. Every other exit returns 0.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_ReadExcelFile")> _
    Function velvilix_ReadExcelFile(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Integer
        Dim registrationState As String = RegistryFunctions.TryGetRegistryString("Software\VelteZa", "registrationcomplete")
        ' Any stored value other than "2.5", including a missing one, is treated as unregistered
        ' and opens the registration form.
        If registrationState <> "2.5" Then
            Dim register As New frmRegisterEnter
            register.ShowDialog()
            ' If the user leaves the form without completing registration, no file dialog is shown
            ' and the call returns 0.
            If register.WasRegistrationCompleted = False Then
                Return 0
            End If
        End If
        Dim form As New frmOpenExcelFile
        ' ShowModalDialog makes the form a modal child of the AutoCAD main window, unlike the
        ' plain ShowDialog used for the registration form above. After it returns, only the exact
        ' text "CANCEL" in ReturnValue counts as a cancel. Any other value goes on to the path
        ' check.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(form)
        ' A cancelled dialog or a path that does not exist returns 0 and leaves ExcelSettings
        ' unchanged.
        If form.ReturnValue = "CANCEL" Then form.Dispose() : Return 0
        ' The path is read from the text box before Dispose runs, while the form's controls still
        ' hold what the user entered.
        Dim path As String = form.txtExcelFile.Text
        ' File.Exists also returns False for an empty text box, a directory path, or a file the
        ' process cannot access. Each of these ends the call with 0.
        If Not File.Exists(path) Then form.Dispose() : Return 0
        form.Dispose()
        form.Close()

        ' This replaces any earlier workbook reference without closing it first.
        ExcelSettings = New clsReadExcel(path)
        ' IsValid is read only after this call, so the result below reflects the check made on the
        ' workbook just opened.
        ExcelSettings.CheckValidity()
        ' Returns 1 only when CheckValidity accepts the workbook. Otherwise the rejected workbook
        ' is closed, as on the HydroCAD path, and it returns 0.
        If Not ExcelSettings.IsValid Then ExcelSettings.CloseExcel() : Return 0
        Return 1
    End Function
    ''' <summary>
    ''' Shows the About form with the registration details followed by any text arguments from LISP.
    ''' For example, (Velvilix_net_About "v1" 3 "notes") appends "v1" and "notes" and skips 3. LISP
    ''' receives nil.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("Velvilix_net_About")> _
    Sub Velvilix_net_About(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer)
        Dim i As Integer
        ' For a buffer of three items, total is 2 and the loop visits indices 0, 1 and 2. Because
        ' i never exceeds total, every AsArray index stays inside the array.
        Dim total As Integer
        ' total is the last valid index, so an empty buffer, or none when LISP passes no
        ' arguments, gives -1 and the loop below is skipped.
        total = If(args Is Nothing, -1, args.AsArray.Length - 1)
        i = 0
        ' Items are added as label/value pairs, registration first. frmAbout receives them in this
        ' order, followed by any string arguments.
        Dim r As New ArrayList
        ' The same registry key and expected value as the loaders decide the branch, so the About
        ' form and the loaders agree on whether the product counts as registered.
        Dim file As String = RegistryFunctions.TryGetRegistryString("Software\VelteZa", "registrationcomplete")
        If file = "2.5" Then
            Dim email As String = RegistryFunctions.TryGetRegistryString("Software\VelteZa", "email")
            r.Add("Registered To")
            r.Add(email)
            Dim regcode As String = RegistryFunctions.TryGetRegistryString("Software\VelteZa", "registration")
            r.Add("Registration Code")
            r.Add(regcode)

        Else
            ' The empty second entry keeps the list in label/value pairs. Both branches add an
            ' even number of items, so the string arguments that follow always start at an even
            ' index.
            r.Add("This has not been registered.")
            r.Add("")
        End If

        While i <= total
            ' Only string arguments are appended after the registration lines. Arguments of any
            ' other type are ignored.
            If args.AsArray(i).TypeCode = Autodesk.AutoCAD.Runtime.LispDataType.Text Then
                ' Value is added as an Object. For Text items it is the string itself.
                r.Add(args.AsArray(i).Value)
            End If
            i = i + 1
        End While


        Dim form As New frmAbout
        ' Info receives the finished list before ShowDialog, so the form has all its content when
        ' it opens. Dispose releases the form after the dialog closes.
        form.Info(r)
        form.ShowDialog()
        form.Dispose()

    End Sub
    ''' <summary>
    ''' Shows the e-mail registration form with the standard ShowDialog rather than the host's modal
    ''' dialog call, and ignores args.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("testemail")> _
        Function testemail(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' Returns Nothing (nil in LISP) after the form closes, whatever the user entered.
        Dim form As New frmRegisterEmail
        form.ShowDialog()
        Return Nothing
    End Function
    ''' <summary>
    ''' Possible results: 1 means the workbook loaded, validated and stays open. 0 means
    ''' registration was not completed. -1 means the file search threw, and -2 means the search
    ''' found nothing. -3 means the path does not exist. -4 means SetExcel refused the workbook, and
    ''' -5 means CheckValidity rejected it. The checks run in that order, so a workbook that
    ''' SetExcel refuses never reaches validation and gives -4, not -5.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("VelvilixHydrocad")> _
    Function VelvilixHydrocad(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Integer
        ' success only carries the code to the matching Return. Each exit sets it right before
        ' returning.
        Dim success As Integer
        Dim registrationState As String = RegistryFunctions.TryGetRegistryString("Software\VelteZa", "registrationcomplete")
        If registrationState <> "2.5" Then
            Dim register As New frmRegisterEnter
            register.ShowDialog()
            If register.WasRegistrationCompleted = False Then
                success = 0
                Return success
            End If
        End If
        Dim reader As New clsHydrocadReader
        ' The HydroCAD data is read before the calculator workbook is looked up. The reader
        ' therefore already holds its values when SetExcel later receives the workbook.
        reader.doRead()
        ' The extra debug output runs only while a debugger is attached, so normal sessions skip
        ' it.
        If System.Diagnostics.Debugger.IsAttached Then
            reader.Debug()
        End If
        Dim path As String
        ' Only Autodesk.AutoCAD.Runtime.Exception is caught by this Try. Any other exception type
        ' propagates to the caller, for example the NullReferenceException raised when no drawing
        ' is active.
        Try
            ' The calculator is located by name through the host's file search for the active
            ' drawing's database. A search that throws ends the call with -1 rather than
            ' propagating into LISP.
            path = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.Current.FindFile("VELVILIX_Hydrocad_Calculator.xls", _
                            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database, Autodesk.AutoCAD.DatabaseServices.FindFileHint.Default)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            success = -1
            Return success
        End Try
        ' A search that finishes without a match gives Nothing instead of throwing, which is why
        ' this case has its own code.
        If path Is Nothing Then
            success = -2
            Return success
        End If
        ' This catches a path that the search returned but that no longer points to a file. Of all
        ' the failure exits, only this one shows a message to the user.
        If Not File.Exists(path) Then
            MsgBox("Could not find the VELVILIX_Hydrocad_Calculator.xls file. Please contact support")
            success = -3
            Return success
        End If
        ' ExcelSettings is assigned before SetExcel runs, so after -4 or -5 the field still refers
        ' to the rejected, closed workbook object. SetExcel passes the open workbook to the
        ' reader, and its Boolean result decides whether validation runs at all.
        ExcelSettings = New clsReadExcel(path)
        ' On -4 and -5 the workbook is closed before returning, so a failed call leaves no open
        ' workbook. After success it stays open until velvilix_CloseExcel.
        If Not reader.SetExcel(ExcelSettings) Then
            ExcelSettings.CloseExcel()
            success = -4
            Return success
        End If
        ' Validity is checked only once SetExcel has accepted the workbook.
        ExcelSettings.CheckValidity()
        If Not ExcelSettings.IsValid Then
            ExcelSettings.CloseExcel()
            success = -5
            Return success
        End If
        success = 1
        Return success
    End Function
    ''' <summary>
    ''' Returns the reader's LISP data directly, or nil when registration is not completed. It opens
    ''' no workbook and leaves ExcelSettings untouched, so it does not prepare the velvilix_
    ''' getters.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("GetVelvilixHydrocad")> _
    Function GetVelvilixHydrocad(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim file As String = RegistryFunctions.TryGetRegistryString("Software\VelteZa", "registrationcomplete")
        If file <> "2.5" Then
            Dim register As New frmRegisterEnter
            register.ShowDialog()
            If register.WasRegistrationCompleted = False Then
                Return Nothing
            End If
        End If
        ' doRead runs before SetLisp so the returned buffer reflects the values just read.
        Dim hydrocad As New clsHydrocadReader
        hydrocad.doRead()
        If System.Diagnostics.Debugger.IsAttached Then
            hydrocad.Debug()
        End If
        ' SetLisp is accessed with no arguments, and its buffer goes back to LISP unchanged.
        Return hydrocad.SetLisp
    End Function

    ''' <summary>
    ''' Each getter builds a new buffer on every call and reads the property straight from
    ''' ExcelSettings. If no loader has run on this instance, ExcelSettings is Nothing and the
    ''' property access throws a NullReferenceException instead of returning nil.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_BedWidth")> _
    Function velvilix_BedWidth(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' The bed width comes back as a one-element list.
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.BedWidth))
        Return buf
    End Function
    ''' <summary>
    ''' Uses the same one-element shape as velvilix_BedWidth, so LISP reads the value with car.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_BedLength")> _
    Function velvilix_BedLength(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.BedLength))
        Return buf
    End Function
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_StoneDepthAbove")> _
    Function velvilix_StoneDepthAbove(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.StoneDepthAbove))
        ' Value-with-units getters return a two-element list: the number followed by its unit
        ' text as a string.
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.StoneDepthAboveUnits))
        Return buf
    End Function
    ''' <summary>
    ''' Same two-element shape as velvilix_StoneDepthAbove: the depth comes first and its units
    ''' string second. LISP can take the number with car and the units with cadr.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_StoneDepthBelow")> _
    Function velvilix_StoneDepthBelow(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.StoneDepthBelow))
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.StoneDepthBelowUnits))
        Return buf
    End Function
    ''' <summary>
    ''' The LISP name comes from the attribute, not from the method name. AutoLISP symbol names are
    ''' case-insensitive, so callers may spell it in any casing.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_Units")> _
    Function velvilix_units(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' A string-only result with no numeric part.
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.Units))
        Return buf
    End Function

    ''' <summary>
    ''' Returns a one-element list holding only the border value. Unlike the stone depths, no units
    ''' string is attached.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_AdditionalStoneBorder")> _
    Function velvilix_AdditionalStoneBorder(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.AdditionalStoneBorder))
        Return buf
    End Function
    ''' <summary>
    ''' The count is tagged as a LISP real, so LISP receives it as a real number.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_NumberOfChambersLong")> _
    Function velvilix_NumberOfChambersLong(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.NumberOfChambersLong))
        Return buf
    End Function
    ''' <summary>
    ''' The attribute spells this name with a lower-case "of". Since AutoLISP names are
    ''' case-insensitive, either spelling reaches this function.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_NumberofChambersWide")> _
    Function velvilix_NumberofChambersWide(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.NumberofChambersWide))
        Return buf
    End Function
    ''' <summary>
    ''' ChamberLength, ChamberWidth, ChamberSpacing and ChamberLengthAdjustment each return a
    ''' one-element real list and ignore args.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_ChamberLength")> _
    Function velvilix_ChamberLength(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.ChamberLength))
        Return buf
    End Function
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_ChamberWidth")> _
    Function velvilix_ChamberWidth(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.ChamberWidth))
        Return buf
    End Function
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_ChamberSpacing")> _
    Function velvilix_ChamberSpacing(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.ChamberSpacing))
        Return buf
    End Function
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_ChamberLengthAdjustment")> _
    Function velvilix_ChamberLengthAdjustment(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.ChamberLengthAdjustment))
        Return buf
    End Function
    ''' <summary>
    ''' The units come from StorageProvidedUnitOfMeasure rather than a property ending in Units. The
    ''' result still has the number-then-string shape.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_StorageProvided")> _
    Function velvilix_StorageProvided(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.StorageProvided))
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.StorageProvidedUnitOfMeasure))
        Return buf
    End Function
    ''' <summary>
    ''' Stone, chamber and connector storage each return their own units string. LISP code should
    ''' read each string rather than assume the three share one unit.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_StoneStorageProvided")> _
    Function velvilix_StoneStorageProvided(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.StoneStorageProvided))
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.StoneStorageProvidedUnits))
        Return buf
    End Function
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_ChamberStorageProvided")> _
    Function velvilix_ChamberStorageProvided(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.ChamberStorageProvided))
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.ChamberStorageProvidedUnits))
        Return buf
    End Function
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_ConnectorStorageProvided")> _
    Function velvilix_ConnectorStorageProvided(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.ConnectorStorageProvided))
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.ConnectorStorageProvidedUnits))
        Return buf
    End Function
    ''' <summary>
    ''' velvilix_VolumeOfField and velvilix_VolumeOfStone follow the same number-then-units pattern
    ''' as the storage getters.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_VolumeOfField")> _
    Function velvilix_VolumeOfField(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.VolumeOfField))
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.VolumeOfFieldUnits))
        Return buf
    End Function
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_VolumeOfStone")> _
    Function velvilix_VolumeOfStone(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.VolumeOfStone))
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.VolumeOfStoneUnits))
        Return buf
    End Function
    ''' <summary>
    ''' Returns text only, like velvilix_Units and velvilix_ChosenModel.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_TypeOfSystem")> _
    Function velvilix_TypeOfSystem(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.TypeOfSystem))
        Return buf
    End Function
    ''' <summary>
    ''' Same two-element shape as velvilix_StorageProvided, so LISP can compare required and
    ''' provided storage element by element.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_StorageRequired")> _
    Function velvilix_StorageRequired(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.StorageRequired))
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.StorageRequiredUnitOfMeasure))
        Return buf
    End Function
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_ChosenModel")> _
    Function velvilix_ChosenModel(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.ChosenModel))
        Return buf
    End Function
    ''' <summary>
    ''' Calls CloseExcel on whatever ExcelSettings holds. If no loader ran first, the field is
    ''' Nothing and this call throws.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_CloseExcel")> _
    Function velvilix_CloseExcel(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ExcelSettings.CloseExcel()
        ' Returns nil to LISP. Getters called after this still read from the same ExcelSettings
        ' object.
        Return Nothing
    End Function
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_NewMaterialsListTitle")> _
    Function velvilix_NewMaterialsListTitle(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' Title of the materials list as a single string. velvilix_NewMaterialsList returns the
        ' rows themselves.
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, ExcelSettings.NewMaterialsListTitle))
        Return buf
    End Function
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_NewMaterialsList")> _
    Function velvilix_NewMaterialsList(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' The array is fetched once into a local, so the property is not read again inside the
        ' loops. If the property returns Nothing, UBound throws. If dimension 2 has no elements,
        ' UBound returns -1, the outer loop is skipped, and an empty buffer is returned.
        Dim materials(,) As String = ExcelSettings.NewMaterialsList
        Dim j As Integer
        Dim i As Integer
        ' Dimension 2 indexes rows and dimension 1 indexes columns. Each row becomes one nested
        ' LISP list of strings between ListBegin and ListEnd. For example, an array with bounds
        ' (0 To 2, 0 To 3) yields 4 sublists of 3 strings each.
        For j = 0 To UBound(materials, 2)
            buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListBegin, -1))
            ' The inner loop walks dimension 1 in index order, so each sublist holds one row's
            ' column values from first to last.
            For i = 0 To UBound(materials, 1)
                buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Text, materials(i, j)))
            Next i
            buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.ListEnd, -1))
        Next j

        Return buf
    End Function
    ''' <summary>
    ''' Returns a one-element real list, the same pattern as velvilix_BedWidth.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_TitleScale")> _
    Function velvilix_TitleScale(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.TitleScale))
        Return buf
    End Function
    ''' <summary>
    ''' Returns a one-element real list with the text and dimension height read from the workbook.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("velvilix_TextDimHeight")> _
    Function velvilix_TextDimHeight(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, ExcelSettings.TextDimHeight))
        Return buf
    End Function
    ''' <summary>
    ''' Shows the Excel check form modally through the host, ignores args, and does not read or
    ''' change ExcelSettings.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.LispFunction("testexcel")> _
        Function testexcel(ByVal args As Autodesk.AutoCAD.DatabaseServices.ResultBuffer) As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim form As New frmExcelCheck
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(form)
        ' Dispose runs before Close here, the same order used after the file dialog in
        ' velvilix_ReadExcelFile.
        form.Dispose()
        form.Close()
        Dim buf As New Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        ' Always returns 1.0, whatever happens in the form.
        buf.Add(New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.Runtime.LispDataType.Double, 1.0))
        Return buf
    End Function
End Class
