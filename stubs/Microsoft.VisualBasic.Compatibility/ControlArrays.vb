' Stand-in for the control arrays of Microsoft.VisualBasic.Compatibility.VB6, the VB6 compatibility
' library, which is not to be had here. Members are kept by a Short index; an event that a member
' raises is raised again by its array with that member as sender.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public MustInherit Class BaseControlArray(Of T As Component)
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly members As New SortedDictionary(Of Short, T)

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Short) As T
            Get
                Return members(index)
            End Get
        End Property

        Public Function GetIndex(ByVal member As T) As Short
            For Each pair As KeyValuePair(Of Short, T) In members
                If pair.Value Is member Then Return pair.Key
            Next
            Return -1
        End Function

        Public Sub SetIndex(ByVal member As T, ByVal index As Short)
            members(index) = member
            HookUpEvents(member)
        End Sub

        ''' <summary>Makes member index a new control like the first member, on the same parent.</summary>
        Public Sub Load(ByVal index As Short)
            Dim model As Control = CType(CObj(members.Values.First()), Control)
            Dim made As Control = CType(Activator.CreateInstance(model.GetType()), Control)
            ' Only size, font, colours and text carry over, so the new control sits at its
            ' parent's origin with other properties left at their defaults. In VB6, Load copies
            ' the model's other properties as well, position included, and sets only Visible to
            ' False.
            made.Size = model.Size
            made.Font = model.Font
            made.ForeColor = model.ForeColor
            made.BackColor = model.BackColor
            made.Text = model.Text
            made.Visible = False
            If model.Parent IsNot Nothing Then model.Parent.Controls.Add(made)
            SetIndex(CType(CObj(made), T), index)
        End Sub

        Public Sub Unload(ByVal index As Short)
            Dim member As Control = CType(CObj(members(index)), Control)
            members.Remove(index)
            If member.Parent IsNot Nothing Then member.Parent.Controls.Remove(member)
            member.Dispose()
        End Sub

        Protected MustOverride Sub HookUpEvents(ByVal member As T)

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Arrays of controls that raise Click, Enter, Leave and the key events.</summary>
    Public MustInherit Class InputControlArray(Of T As Control)
        Inherits BaseControlArray(Of T)

        Public Event Click As EventHandler
        Public Event Enter As EventHandler
        Public Event Leave As EventHandler
        Public Event TextChanged As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event KeyUp As KeyEventHandler
        Public Event KeyPress As KeyPressEventHandler

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Protected Overrides Sub HookUpEvents(ByVal member As T)
            AddHandler member.Click, Sub(s, e) RaiseEvent Click(s, e)
            AddHandler member.Enter, Sub(s, e) RaiseEvent Enter(s, e)
            AddHandler member.Leave, Sub(s, e) RaiseEvent Leave(s, e)
            AddHandler member.TextChanged, Sub(s, e) RaiseEvent TextChanged(s, e)
            AddHandler member.KeyDown, Sub(s, e) RaiseEvent KeyDown(s, e)
            AddHandler member.KeyUp, Sub(s, e) RaiseEvent KeyUp(s, e)
            AddHandler member.KeyPress, Sub(s, e) RaiseEvent KeyPress(s, e)
        End Sub
    End Class

    Public Class TextBoxArray
        Inherits InputControlArray(Of TextBox)
        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class ComboBoxArray
        Inherits InputControlArray(Of ComboBox)
        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class LabelArray
        Inherits InputControlArray(Of Label)
        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class CheckBoxArray
        Inherits InputControlArray(Of CheckBox)
        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits InputControlArray(Of RadioButton)
        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class ToolStripMenuItemArray
        Inherits BaseControlArray(Of ToolStripMenuItem)

        Public Event Click As EventHandler

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Protected Overrides Sub HookUpEvents(ByVal member As ToolStripMenuItem)
            AddHandler member.Click, Sub(s, e) RaiseEvent Click(s, e)
        End Sub
    End Class

End Namespace
