' Passes client settings through to ModuleOPCSystems as methods on a designer-hostable component:
' a watchdog rate and network node alias entries. Both alias methods call
' ModuleOPCSystems.AddNetworkNodeAlias. Removal is done by mapping a name to itself rather than by
' deleting an entry.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

Public Class OPCControlsNetworkNodes
    Inherits System.ComponentModel.Component

#Region "Windows Form Designer generated code "
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        Me.New()
        Container.Add(Me)
    End Sub
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub
    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub
#End Region

    <Description("Set the clients watchdog rate in seconds.")> _
    Sub SetWatchDogRate(ByVal Rate As Integer)
        ' The rate is assigned directly without any range check, so zero or negative values are
        ' stored as given.
        WatchDogRate = Rate
    End Sub

    <Description("Add a network node alias assignement.")> _
    Sub AddNetworkNodeAlias(ByVal Original As String, ByVal Revised As String)
        ' Both names are passed through unchanged.
        ModuleOPCSystems.AddNetworkNodeAlias(Original, Revised)
    End Sub

    <Description("Remove a network node alias assignement.")> _
    Sub RemoveNetworkNodeAlias(ByVal Original As String)
        ' Removal records Original as its own alias. For example, after AddNetworkNodeAlias("A",
        ' "B"), calling RemoveNetworkNodeAlias("A") makes the call AddNetworkNodeAlias("A", "A").
        ModuleOPCSystems.AddNetworkNodeAlias(Original, Original)
    End Sub

End Class
