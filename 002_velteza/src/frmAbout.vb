''' <summary>
''' Shows version and build details in a list and copies the same text to the clipboard on request.
''' A caller passes label/value pairs to Info, which adds a fixed version row, one row per pair, and
''' then a row with the running assembly's path and last write time. Button1 copies whatever text
''' Info has built up so far.
''' </summary>
Public Class frmAbout
    ''' <summary>
    ''' Grows with every Info call, one CRLF-terminated line per row, and is never cleared.
    ''' </summary>
    Dim CopyText As String
    Public Sub Info(ByVal args As ArrayList)
        Dim lvItem As System.Windows.Forms.ListViewItem = Nothing
        Dim Last As Integer
        Dim i As Integer

        ' An empty list adds no rows at all, not even the version row.
        If args.Count < 1 Then Exit Sub
        Last = args.Count - 1
        i = 0
        lvItem = New System.Windows.Forms.ListViewItem("Version Number", 0)
        lvItem.SubItems.Add("2.6")
        CopyText = CopyText & "Version Number V 2.6" & vbCrLf
        cboDetails.Items.Add(lvItem)
        ' Reads args two at a time as label then value, so the list is expected to have an even
        ' count.
        Do Until i > Last
            lvItem = New System.Windows.Forms.ListViewItem(args(i).ToString, 0)

            CopyText = CopyText & args(i).ToString & " "
            i = i + 1
            lvItem.SubItems.Add(args(i).ToString)
            CopyText = CopyText & args(i).ToString & vbCrLf

            cboDetails.Items.Add(lvItem)
            i = i + 1
        Loop
        Dim executingAsm As System.Reflection.AssemblyName = System.Reflection.Assembly.GetExecutingAssembly().GetName()

        Dim CodeBase As String = executingAsm.CodeBase
        CodeBase = CodeBase.Substring(8)
        lvItem = New System.Windows.Forms.ListViewItem(CodeBase, 0)
        CopyText = CopyText & CodeBase & " "
        lvItem.SubItems.Add(IO.File.GetLastWriteTime(CodeBase))
        CopyText = CopyText & IO.File.GetLastWriteTime(CodeBase) & vbCrLf
        cboDetails.Items.Add(lvItem)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Clipboard.SetText(CopyText)
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
