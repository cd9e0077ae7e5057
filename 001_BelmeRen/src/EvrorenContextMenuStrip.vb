' Context menu strip that passes its container straight to the base constructor.
Imports System.ComponentModel

Public Class EvrorenContextMenuStrip
    Inherits ContextMenuStrip

    Private _components As IContainer

    Public Sub New(ByVal components As IContainer)
        MyBase.New(components)
    End Sub


End Class
