' Plain stand-in for the AutoCAD host (Autodesk.AutoCAD.Runtime): not Autodesk's code, only the members the plug-in calls.
Namespace Autodesk.AutoCAD.Runtime

    Public Class Exception
        Inherits System.Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    <Flags>
    Public Enum CommandFlags
        Modal = 0
        Transparent = 1
        UsePickSet = 2
        Redraw = 4
        NoBlockEditor = &H2000000
    End Enum

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property Flags As CommandFlags
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
        Public Sub New(globalName As String, flags As CommandFlags)
            Me.GlobalName = globalName
            Me.Flags = flags
        End Sub
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    ''' <summary>Runtime class of a drawing object; DxfName is its DXF class name.</summary>
    Public Class RXClass
        Public ReadOnly Property DxfName As String
        Public ReadOnly Property Name As String
        Public Sub New(name As String, dxfName As String)
            Me.Name = name
            Me.DxfName = dxfName
        End Sub
    End Class

    ''' <summary>The runtime class name and DXF name a drawing object class reports through ObjectClass.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Friend NotInheritable Class RXClassNameAttribute
        Inherits Attribute
        Public ReadOnly Property Name As String
        Public ReadOnly Property DxfName As String
        Public Sub New(name As String, dxfName As String)
            Me.Name = name
            Me.DxfName = dxfName
        End Sub
    End Class

End Namespace
