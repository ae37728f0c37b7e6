' Builds and reads AutoLISP-style lists held in AutoCAD ResultBuffers. The Add…ToResult routines
' append `(name value)` sublists, written as ListBegin and ListEnd markers around the entries. The
' readers treat the buffer as one outer list and start after its first ListBegin. They ignore the
' last entry, which they take to be the outer ListEnd, and follow nesting by counting the markers.
' Every member is Shared and no state is kept between calls.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Public Class ceResultBuffer

    ''' <summary>
    ''' Counts the top-level elements of the outer list, with a whole sublist counting as one. For
    ''' example, LB, Text "a", Int16 1, LB, Text "b", LE, LE has upper bound 6, so UpperIndex is 5.
    ''' Indexes 1 to 5 are scanned, "a", 1 and the sublist are counted, and the result is 3.
    ''' </summary>
    Public Shared Function ListLength(ByVal rb As ResultBuffer) As Integer
        Dim tv As TypedValue
        Dim i As Integer
        Dim count As Integer
        ' Minus one drops the final entry from the scan, so buffers with fewer than five entries
        ' return 0 at once.
        Dim UpperIndex As Integer = rb.AsArray.GetUpperBound(0) - 1

        ListLength = 0

        If UpperIndex < 3 Then
            Exit Function
        End If

        i = 0
        ' If there is no ListBegin, i stops at UpperIndex, the increment below moves past it, and
        ' the For loop never runs, giving 0.
        Do While i < UpperIndex And Not rb.AsArray(i).TypeCode = LispDataType.ListBegin
            i += 1
        Loop
        i += 1


        count = 0
        ListLength = 0

        For i = i To UpperIndex
            tv = rb.AsArray(i)

            ' count is the depth inside the outer list. An entry is counted only at depth zero, so
            ' a sublist's ListBegin is counted before the depth rises, and its own ListEnd is read
            ' while the depth is still 1.
            If count = 0 Then ListLength += 1

            If tv.TypeCode = LispDataType.ListEnd Then
                count -= 1
            ElseIf tv.TypeCode = LispDataType.ListBegin Then
                count += 1
            End If
        Next

    End Function

    ''' <summary>
    ''' Returns the entries of the zero-based top-level element. A sublist element comes back with
    ''' its own ListBegin and ListEnd. In the example above, "2" gives LB, Text "b", LE.
    ''' ElementNumber is a String and is compared to the Integer index by implicit conversion.
    ''' </summary>
    Public Shared Function Nth(ByVal rb As ResultBuffer, ByVal ElementNumber As String) As ResultBuffer
        Dim tv As TypedValue
        Dim i As Integer
        Dim count As Integer
        Dim index = -1
        Dim rbnew As New ResultBuffer
        Dim UpperIndex As Integer = rb.AsArray.GetUpperBound(0) - 1

        ' Nth has not been assigned yet, so this exit returns Nothing.
        If UpperIndex < 3 Then
            Exit Function
        End If

        i = 0
        Do While i < UpperIndex And Not rb.AsArray(i).TypeCode = LispDataType.ListBegin
            i += 1
        Loop
        i += 1


        count = 0

        For i = i To UpperIndex
            tv = rb.AsArray(i)

            If count = 0 Then index += 1

            If tv.TypeCode = LispDataType.ListEnd Then
                count -= 1
            End If
            If tv.TypeCode = LispDataType.ListBegin Then
                count += 1
            End If
            If index = ElementNumber Then
                rbnew.Add(tv)
            End If
        Next

        ' If the list has fewer elements than requested, index never reaches ElementNumber, and
        ' Nothing is returned instead of an empty buffer.
        If index >= ElementNumber Then
            Nth = rbnew
            Exit Function
        Else
            Nth = Nothing
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Finds the first direct sublist whose first entry is Text equal to GroupName, ignoring case,
    ''' and returns the entries after that name. For LB, LB, Text "Width", Double 2.5, LE, LE it
    ''' returns just Double 2.5. It returns Nothing when there is no match or fewer than five
    ''' entries.
    ''' </summary>
    Public Shared Function GetGroup(ByVal rb As ResultBuffer, ByVal GroupName As String) As ResultBuffer

        GetGroup = Nothing

        Dim tv As TypedValue
        Dim i As Integer
        Dim count As Integer
        Dim UpperIndex As Integer = rb.AsArray.GetUpperBound(0) - 1

        If UpperIndex < 3 Then
            Exit Function
        End If

        i = 0
        Do While i < UpperIndex And Not rb.AsArray(i).TypeCode = LispDataType.ListBegin
            i += 1
        Loop
        i += 1


        count = 0

        For i = i To UpperIndex
            tv = rb.AsArray(i)

            If tv.TypeCode = LispDataType.ListEnd Then
                count -= 1
            End If

            If tv.TypeCode = LispDataType.ListBegin Then
                count += 1
                ' Depth 1 means a sublist directly inside the outer list; deeper sublists are
                ' never matched by name.
                If count = 1 Then
                    i += 1
                    If i < UpperIndex Then

                        tv = rb.AsArray(i)
                        If tv.TypeCode = LispDataType.Text Then
                            If tv.Value.ToString.ToUpper = GroupName.ToUpper Then

                                'we are already in the group need to find all elements in group already

                                GetGroup = New ResultBuffer
                                i += 1

                                Do While i <= UpperIndex And count >= 1
                                    tv = rb.AsArray(i)
                                    If tv.TypeCode = LispDataType.ListEnd Then
                                        count -= 1
                                    ElseIf tv.TypeCode = LispDataType.ListBegin Then
                                        count += 1

                                    End If

                                    ' The group's closing ListEnd drops count to 0 before this
                                    ' check, so it is left out, while the markers of nested lists
                                    ' are kept.
                                    If count >= 1 Then
                                        GetGroup.Add(tv)
                                    End If
                                    i += 1
                                Loop
                                ' Pushes i past the end so the For loop stops and the first match
                                ' wins.
                                i = UpperIndex + 1
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' True is stored as a T_atom and False as Nil, which follows the Lisp convention.
    ''' </summary>
    Public Shared Sub AddBooleanToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Boolean)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))
        If FieldValue = True Then
            MyBuff.Add(New TypedValue(LispDataType.T_atom, FieldValue))
        Else
            MyBuff.Add(New TypedValue(LispDataType.Nil, ""))
        End If

        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))
    End Sub


    ''' <summary>
    ''' Like the other single-value adders, this appends four entries forming `(name value)`, and
    ''' GetGroup on the name returns only the value entry.
    ''' </summary>
    Public Shared Sub Add3dPointToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Autodesk.AutoCAD.Geometry.Point3d)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))
        MyBuff.Add(New TypedValue(LispDataType.Point3d, FieldValue))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))
    End Sub

    Public Shared Sub AddDoubleToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Double)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))
        MyBuff.Add(New TypedValue(LispDataType.Double, FieldValue))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))
    End Sub
    ''' <summary>
    ''' The Decimal is stored under the Double type code, so it reads back as a Double.
    ''' </summary>
    Public Shared Sub AddDecimalToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Decimal)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))
        MyBuff.Add(New TypedValue(LispDataType.Double, FieldValue))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))
    End Sub

    Public Shared Sub AddStringToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As String)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldValue))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))
    End Sub

    Public Shared Sub AddIntegerToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As Integer)
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))
        ' Stored under the Int16 type code.
        MyBuff.Add(New TypedValue(LispDataType.Int16, FieldValue))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))
    End Sub

    ''' <summary>
    ''' Copies each entry of FieldValue into a new TypedValue inside an extra list, giving `(name
    ''' (entries…))`. GetGroup on the name therefore returns the inner ListBegin, the entries and
    ''' the inner ListEnd.
    ''' </summary>
    Public Shared Sub AddResultBufferToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByVal FieldValue As ResultBuffer)
        Dim i As Integer
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName))
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1))
        For i = 0 To UBound(FieldValue.AsArray)
            MyBuff.Add(New TypedValue(FieldValue.AsArray(i).TypeCode, FieldValue.AsArray(i).Value))
        Next
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1))

    End Sub

    ''' <summary>
    ''' Appends the copied entries flat, with no name and no surrounding markers.
    ''' </summary>
    Public Shared Sub AddResultBufferToResult(ByRef MyBuff As ResultBuffer, ByVal FieldValue As ResultBuffer)
        Dim i As Integer
        For i = 0 To UBound(FieldValue.AsArray)
            MyBuff.Add(New TypedValue(FieldValue.AsArray(i).TypeCode, FieldValue.AsArray(i).Value))
        Next
    End Sub

    Public Shared Sub AddStringArrayToResult(ByRef MyBuff As ResultBuffer, ByVal FieldName As String, ByRef strArray As Array)
        Dim i As Integer
        MyBuff.Add(New TypedValue(LispDataType.ListBegin, -1)) 'add list start
        MyBuff.Add(New TypedValue(LispDataType.Text, FieldName)) 'add Name of list
        ' Nothing entries are skipped, so an empty or all-Nothing array yields just `(name)`.
        For i = 0 To strArray.Length - 1 ' add the elements of the array
            If strArray(i) IsNot Nothing Then
                MyBuff.Add(New TypedValue(LispDataType.Text, strArray(i)))
            End If
        Next
        MyBuff.Add(New TypedValue(LispDataType.ListEnd, -1)) ' end list
    End Sub


End Class
