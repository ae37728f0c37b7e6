' Stand-in for the AutoCAD .NET API. AutoCAD is a CAD system and is not rebuilt here: this holds only
' the types and members that the plug-ins call, enough for their code to run outside AutoCAD.
Imports System.Windows.Forms

Namespace Autodesk.AutoCAD.Runtime

    ''' <summary>Marks a method that LISP calls by the given name.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public Class LispFunctionAttribute
        Inherits Attribute

        Public ReadOnly Property GlobalName As String

        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

    ''' <summary>What the host throws when a request fails.</summary>
    Public Class Exception
        Inherits System.Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>The type codes of the values that pass between LISP and the plug-ins.</summary>
    Public Enum LispDataType As Short
        [Double] = 5001
        Int16 = 5003
        Text = 5005
        Point3d = 5009
        ListBegin = 5016
        ListEnd = 5017
        Nil = 5019
        T_atom = 5021
    End Enum

End Namespace

Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point3d
        Public ReadOnly X, Y, Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Structure

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object

        Public Sub New(typeCode As Short, value As Object)
            Me.TypeCode = typeCode
            ' LISP holds reals as doubles and integers as shorts, whatever type the caller hands in.
            Select Case typeCode
                Case Runtime.LispDataType.Double
                    Me.Value = CDbl(value)
                Case Runtime.LispDataType.Int16
                    Me.Value = CShort(value)
                Case Else
                    Me.Value = value
            End Select
        End Sub
    End Structure

    ''' <summary>A flat sequence of typed values; ListBegin and ListEnd mark the brackets of nested lists.</summary>
    Public Class ResultBuffer
        Private ReadOnly Values As New List(Of TypedValue)

        Public Sub Add(value As TypedValue)
            Values.Add(value)
        End Sub

        Public Function AsArray() As TypedValue()
            Return Values.ToArray()
        End Function
    End Class

    Public Class Database
    End Class

    Public Enum FindFileHint
        [Default]
    End Enum

    Public Class HostApplicationServices
        Public Shared ReadOnly Property Current As New HostApplicationServices

        ''' <summary>The folder of the loaded plug-in; the command line sets it.</summary>
        Friend Shared PlugInFolder As String = AppDomain.CurrentDomain.BaseDirectory

        ''' <summary>Looks for the file in the plug-in's folder, then in the current folder.</summary>
        Public Function FindFile(fileName As String, database As Database, hint As FindFileHint) As String
            For Each folder In {PlugInFolder, Environment.CurrentDirectory}
                Dim path As String = IO.Path.Combine(folder, fileName)
                If IO.File.Exists(path) Then Return path
            Next
            Throw New Runtime.Exception("File not found: " & fileName)
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices

    Public Class Document
        Public ReadOnly Property Database As New DatabaseServices.Database
    End Class

    Public Class DocumentCollection
        Public ReadOnly Property MdiActiveDocument As New Document
    End Class

    Namespace Core

        Public Class Application
            Private Shared ReadOnly SystemVariables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
                {"MENUNAME", "acad"},
                {"WSCURRENT", "Drafting & Annotation"}}

            Public Shared ReadOnly Property DocumentManager As New DocumentCollection

            Protected Sub New()
            End Sub

            Public Shared Function GetSystemVariable(name As String) As Object
                Return SystemVariables(name)
            End Function

            Public Shared Function ShowModalDialog(formToShow As Form) As DialogResult
                Return formToShow.ShowDialog()
            End Function
        End Class

    End Namespace

    Public Class Application
        Inherits Core.Application
    End Class

End Namespace
