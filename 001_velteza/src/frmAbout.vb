Imports System.Windows.Forms

Public Class frmAbout

  ''' <summary>
  ''' Holds the same rows as the list as plain text, one row per line, for the copy button. Info
  ''' only appends to it and never clears it, so each further call adds another full set of rows.
  ''' </summary>
  Private CopyText As String

  Public Sub Info(ByVal args As ArrayList)

    Dim mapPath As String
    Dim lvItem As ListViewItem = Nothing
    ' With no entries the list stays empty, without even the version row.
    If args.Count < 1 Then
      Return
    End If

    Dim argsi As Integer = 0
    Dim iMaxArgs As Integer = args.Count - 1
    Dim assemblyName As System.Reflection.AssemblyName

    lvItem = New ListViewItem("Version Number", 0)
    lvItem.SubItems.Add("2.6")
    CopyText &= "Version Number V 2.6" & vbNewLine
    cboDetails.Items.Add(lvItem)

    ' args holds name, date pairs read two at a time, so its count must be even.
    While argsi <= iMaxArgs
      lvItem = New ListViewItem(args.Item(argsi).ToString, 0)

      CopyText &= args.Item(argsi).ToString & " "

      argsi += 1
      lvItem.SubItems.Add(args.Item(argsi).ToString)
      CopyText &= args.Item(argsi).ToString & vbNewLine
      cboDetails.Items.Add(lvItem)

      argsi += 1

    End While

    assemblyName = System.Reflection.Assembly.GetExecutingAssembly.GetName
    mapPath = assemblyName.CodeBase
    mapPath = mapPath.Substring(8)
    lvItem = New ListViewItem(mapPath, 0)
    CopyText &= mapPath & " "
    ' The row for the running assembly shows its path and last write time, after the version row
    ' and the argument pairs.
    lvItem.SubItems.Add(System.IO.File.GetLastWriteTime(mapPath))
    CopyText &= System.IO.File.GetLastWriteTime(mapPath) & vbNewLine
    cboDetails.Items.Add(lvItem)

  End Sub

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    ' Puts on the clipboard the text that Info built up in CopyText.
    Clipboard.SetText(CopyText)
  End Sub


  Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

  End Sub

End Class
