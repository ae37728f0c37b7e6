Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

''' <summary>J12: (name value) lists; J13: settings in the registry.</summary>
Public Class HelperTests
    Implements IDisposable

    Const Key As String = "Software\VelteZaTests"

    ''' <summary>
    ''' xUnit disposes each test's instance, so every test starts without the key; DeleteSubKeyTree
    ''' with False does not throw when the key is absent, and a failure on one root still lets the
    ''' other be cleared.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each root In {Microsoft.Win32.Registry.CurrentUser, Microsoft.Win32.Registry.LocalMachine}
            Try
                root.DeleteSubKeyTree(Key, False)
            Catch ex As Exception
            End Try
        Next
    End Sub

    <Fact>
    Sub J12_ListsBuiltWithAddToResult_AreReadBack()
        ' Six groups go in: name, width, rows, ok, parts and inner. Inner holds the first group,
        ' read back through Nth, brackets included.
        Dim groups As New ResultBuffer
        Dim parts As Array = New String() {"a", Nothing, "b"}
        ceResultBuffer.AddStringToResult(groups, "name", "chamber")
        ceResultBuffer.AddDoubleToResult(groups, "width", 2.5)
        ceResultBuffer.AddIntegerToResult(groups, "rows", 6)
        ceResultBuffer.AddBooleanToResult(groups, "ok", True)
        ceResultBuffer.AddStringArrayToResult(groups, "parts", parts)
        ceResultBuffer.AddResultBufferToResult(groups, "inner", ceResultBuffer.Nth(AsArgument(groups), 0))
        Dim list As ResultBuffer = AsArgument(groups)

        Assert.Equal(6, ceResultBuffer.ListLength(list))
        ' Nth counts from 0 and returns a group with its own brackets (the -1 values); index 6 is
        ' past the last group, so it gives Nothing.
        Assert.Equal(New Object() {-1, "width", 2.5, -1}, Values(ceResultBuffer.Nth(list, 1)))
        Assert.Null(ceResultBuffer.Nth(list, 6))
        ' The group name is matched without regard to case.
        Assert.Equal(New Object() {"chamber"}, Values(ceResultBuffer.GetGroup(list, "NAME")))
        ' The integer comes back as a Short, since TypedValue stores Int16 values that way.
        Assert.Equal(New Object() {CShort(6)}, Values(ceResultBuffer.GetGroup(list, "rows")))
        Assert.Equal(CShort(LispDataType.T_atom), ceResultBuffer.GetGroup(list, "ok").AsArray()(0).TypeCode)
        ' The Nothing in the array is left out of the group.
        Assert.Equal(New Object() {"a", "b"}, Values(ceResultBuffer.GetGroup(list, "parts")))
        Assert.Equal(New Object() {-1, -1, "name", "chamber", -1, -1}, Values(ceResultBuffer.GetGroup(list, "inner")))
        Assert.Null(ceResultBuffer.GetGroup(list, "missing"))
        Dim pair As New ResultBuffer
        ceResultBuffer.AddStringToResult(pair, "name", "chamber")
        ' A list holding a single group is read back too.
        Assert.Equal(New Object() {"chamber"}, Values(ceResultBuffer.GetGroup(AsArgument(pair), "name")))
    End Sub

    <Fact>
    Sub J12_BuffersOfFewerThanFiveValues_GiveZeroAndNothing()
        Dim pair As New ResultBuffer
        ' Without the outer brackets that AsArgument adds, the buffer is too short to be a list,
        ' so the readers give 0 or Nothing.
        ceResultBuffer.AddStringToResult(pair, "name", "chamber")
        Assert.Equal(0, ceResultBuffer.ListLength(pair))
        Assert.Null(ceResultBuffer.Nth(pair, 0))
        Assert.Null(ceResultBuffer.GetGroup(pair, "name"))
    End Sub

    <Fact>
    Sub J13_ValuesAreWrittenReadAndDeletedByRootName()
        Write_RegistryString("HKEY_CURRENT_USER", Key, "text", "value")
        ' The root is named as text and matched without regard to case.
        Write_RegistryInteger("hkey_current_user", Key, "number", 42)
        Assert.Equal("value", Get_RegistryString("HKEY_CURRENT_USER", Key, "text"))
        Assert.Equal(42, Get_RegistryInteger("HKEY_CURRENT_USER", Key, "number"))
        Delete_RegistryValue("HKEY_CURRENT_USER", Key, "text")
        Assert.Null(Get_RegistryString("HKEY_CURRENT_USER", Key, "text"))
        ' An unknown root reads as 0 or Nothing rather than throwing.
        Assert.Equal(0, Get_RegistryInteger("HKEY_NOWHERE", Key, "number"))
        Assert.Null(Get_RegistryString("HKEY_NOWHERE", Key, "number"))
    End Sub

    <Fact>
    Sub J13_TryFunctions_WriteReadAndDeleteInEitherHive()
        ' These functions take no root; they read back what they write.
        TryWriteRegistryString(Key, "tried", "yes")
        TryWriteRegistryInteger(Key, "triedNumber", 7)
        Assert.Equal("yes", TryGetRegistryString(Key, "tried"))
        Assert.Equal(7, TryGetRegistryInteger(Key, "triedNumber"))
        TryDeleteRegistryValue(Key, "tried")
        Assert.Null(TryGetRegistryString(Key, "tried"))
    End Sub

    <Fact>
    Sub J13_TheUsersValueIsReadBeforeTheMachines()
        Write_RegistryString("HKEY_LOCAL_MACHINE", Key, "where", "machine")
        Write_RegistryString("HKEY_CURRENT_USER", Key, "where", "user")
        ' The user's value hides the machine's until it is deleted, and then the machine's value
        ' shows through.
        Assert.True(DoesHKEYLoclUserSettingExist(Key, "where"))
        Assert.Equal("user", TryGetRegistryString(Key, "where"))
        Delete_RegistryValue("HKEY_CURRENT_USER", Key, "where")
        Assert.False(DoesHKEYLoclUserSettingExist(Key, "where"))
        Assert.Equal("machine", TryGetRegistryString(Key, "where"))
    End Sub

End Class
