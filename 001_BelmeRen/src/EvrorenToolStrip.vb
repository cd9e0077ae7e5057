' Adds data binding to tool strip items, which do not derive from Control. The combo box and the
' status label each implement IBindableComponent the same way. Each creates its BindingContext and
' ControlBindingsCollection on first read and keeps them in private fields. The context can also
' be replaced by assignment. The menu item and drop-down button subclasses add nothing to their
' bases.
Option Strict On
Public Class EvrorenToolStripComboBox
    Inherits System.Windows.Forms.ToolStripComboBox
    Implements System.Windows.Forms.IBindableComponent

    Private m_bindingContext As System.Windows.Forms.BindingContext

    Private m_dataBindings As System.Windows.Forms.ControlBindingsCollection

    ''' <summary>
    ''' When no context was assigned, the getter creates a standalone one. Assigning a form's
    ''' context lets this item share currency managers with that form's controls. Assigning Nothing
    ''' makes the next read create a new context.
    ''' </summary>
    Public Property BindingContext() As System.Windows.Forms.BindingContext Implements System.Windows.Forms.IBindableComponent.BindingContext
        Get
            If (Me.m_bindingContext Is Nothing) Then
                Me.m_bindingContext = New System.Windows.Forms.BindingContext()
            End If

            Return Me.m_bindingContext
        End Get
        Set(ByVal value As System.Windows.Forms.BindingContext)
            Me.m_bindingContext = value
        End Set
    End Property

    ''' <summary>
    ''' Created once with this item as owner and returned on every read, so bindings added through
    ''' it persist.
    ''' </summary>
    Public ReadOnly Property DataBindings() As System.Windows.Forms.ControlBindingsCollection Implements System.Windows.Forms.IBindableComponent.DataBindings
        Get
            If (Me.m_dataBindings Is Nothing) Then
                Me.m_dataBindings = New System.Windows.Forms.ControlBindingsCollection(Me)
            End If

            Return Me.m_dataBindings
        End Get
    End Property
End Class

Public Class EvrorenToolStripMenuItem
    Inherits System.Windows.Forms.ToolStripMenuItem
End Class

Public Class EvrorenToolStripDropDownButton
    Inherits System.Windows.Forms.ToolStripDropDownButton
End Class

''' <summary>
''' Same binding support as EvrorenToolStripComboBox.
''' </summary>
Public Class EvrorenToolStripLabel
    Inherits System.Windows.Forms.ToolStripStatusLabel
    Implements System.Windows.Forms.IBindableComponent

    Private m_bindingContext As System.Windows.Forms.BindingContext

    Private m_dataBindings As System.Windows.Forms.ControlBindingsCollection

    ''' <summary>
    ''' Assigning Nothing here likewise makes the next read create a new, standalone context.
    ''' </summary>
    Public Property BindingContext() As System.Windows.Forms.BindingContext Implements System.Windows.Forms.IBindableComponent.BindingContext
        Get
            If (Me.m_bindingContext Is Nothing) Then
                Me.m_bindingContext = New System.Windows.Forms.BindingContext()
            End If

            Return Me.m_bindingContext
        End Get
        Set(ByVal value As System.Windows.Forms.BindingContext)
            Me.m_bindingContext = value
        End Set
    End Property

    Public ReadOnly Property DataBindings() As System.Windows.Forms.ControlBindingsCollection Implements System.Windows.Forms.IBindableComponent.DataBindings
        Get
            If (Me.m_dataBindings Is Nothing) Then
                Me.m_dataBindings = New System.Windows.Forms.ControlBindingsCollection(Me)
            End If

            Return Me.m_dataBindings
        End Get
    End Property
End Class
