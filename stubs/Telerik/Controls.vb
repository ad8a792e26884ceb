' Stand-in for the Telerik WinForms controls (which cannot be had here), written from the
' program's calls: each control derives from the nearest System.Windows.Forms control and adds
' only the members the program uses.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Telerik.WinControls.UI

    Public Class RadForm
        Inherits Form
        Implements ISupportInitialize

        ''' <summary>
        ''' This is only stored. Telerik applies the named theme when ThemeName is set, but nothing
        ''' here reads it, so the form keeps the plain WinForms look.
        ''' </summary>
        Public Property ThemeName As String

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadTextBox
        Inherits TextBox
    End Class

    Public Class RadButton
        Inherits Button
    End Class

    Public Class RadSpinEditor
        Inherits NumericUpDown

        Public Sub New()
            ' Room for the number-of-fights setting (NumericUpDown's default maximum is 100).
            Maximum = 1000
        End Sub
    End Class

    Public Class RadLabel
        Inherits Label
        Implements ISupportInitialize

        Private _root As RadElement

        Public Property TextAlignment As ContentAlignment
            Get
                Return TextAlign
            End Get
            Set(value As ContentAlignment)
                TextAlign = value
            End Set
        End Property

        Public Function GetChildAt(index As Integer) As RadElement
            If _root Is Nothing Then _root = New RadElement(Me)
            Return _root.GetChildAt(index)
        End Function

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadGroupBox
        Inherits GroupBox
        Implements ISupportInitialize

        Private _root As RadElement

        Public Property HeaderText As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Public Function GetChildAt(index As Integer) As RadElement
            If _root Is Nothing Then _root = New RadElement(Me)
            Return _root.GetChildAt(index)
        End Function

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A Panel that also paints its Text (a WinForms Panel does not).</summary>
    Public Class RadPanel
        Inherits Panel
        Implements ISupportInitialize

        Private _root As RadElement
        Private _textAlignment As ContentAlignment = ContentAlignment.TopLeft

        Public Sub New()
            ResizeRedraw = True
        End Sub

        Public Property TextAlignment As ContentAlignment
            Get
                Return _textAlignment
            End Get
            Set(value As ContentAlignment)
                _textAlignment = value
                Invalidate()
            End Set
        End Property

        Public Function GetChildAt(index As Integer) As RadElement
            If _root Is Nothing Then _root = New RadElement(Me)
            Return _root.GetChildAt(index)
        End Function

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim a As Integer = CInt(_textAlignment)
            Dim flags As TextFormatFlags = TextFormatFlags.WordBreak
            If (a And &H222) <> 0 Then
                flags = flags Or TextFormatFlags.HorizontalCenter
            ElseIf (a And &H444) <> 0 Then
                flags = flags Or TextFormatFlags.Right
            End If
            If (a And &H70) <> 0 Then
                flags = flags Or TextFormatFlags.VerticalCenter
            ElseIf (a And &H700) <> 0 Then
                flags = flags Or TextFormatFlags.Bottom
            End If
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor, flags)
        End Sub

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Enum ToggleStateMode
        None = 0
        Click = 1
        Drag = 2
        ClickAndDrag = 3
    End Enum

    Public Class RadToggleSwitch
        Inherits CheckBox

        Public Event ValueChanged As EventHandler

        ''' <summary>
        ''' This is only stored. In Telerik it decides whether clicking, dragging or both flip the
        ''' switch, but here the CheckBox base toggles on a click whatever this holds.
        ''' </summary>
        Public Property ToggleStateMode As ToggleStateMode

        Public Property Value As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property

        Public Sub SetToggleState(value As Boolean)
            Me.Value = value
        End Sub

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class RadPageViewPage
        Inherits TabPage
    End Class

    Public Class RadPageView
        Inherits TabControl

        Public Property SelectedPage As RadPageViewPage
            Get
                Return TryCast(SelectedTab, RadPageViewPage)
            End Get
            Set(value As RadPageViewPage)
                SelectedTab = value
            End Set
        End Property

        Public ReadOnly Property Pages As TabPageCollection
            Get
                Return TabPages
            End Get
        End Property
    End Class

    Public Class RadListDataItem
        Public Sub New(text As String, value As Object)
            Me.Text = text
            Me.Value = value
        End Sub

        Public Property Text As String
        Public Property Value As Object

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>The items of a RadDropDownList, kept in the underlying ComboBox's list.</summary>
    Public Class RadListDataItemCollection
        Private ReadOnly _items As ComboBox.ObjectCollection

        Friend Sub New(items As ComboBox.ObjectCollection)
            _items = items
        End Sub

        Public Sub Add(item As RadListDataItem)
            _items.Add(item)
        End Sub

        Public Sub Add(text As String)
            _items.Add(New RadListDataItem(text, Nothing))
        End Sub

        Public Sub Clear()
            _items.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As RadListDataItem
            Get
                Return CType(_items(index), RadListDataItem)
            End Get
        End Property
    End Class

    Public Class RadDropDownList
        Inherits ComboBox

        Private ReadOnly _items As RadListDataItemCollection

        Public Shadows Event SelectedIndexChanged As Telerik.WinControls.UI.Data.PositionChangedEventHandler

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            _items = New RadListDataItemCollection(MyBase.Items)
        End Sub

        Public Shadows ReadOnly Property Items As RadListDataItemCollection
            Get
                Return _items
            End Get
        End Property

        ''' <summary>
        ''' -1 clears the selection; any other value outside 0 .. Items.Count - 1 is ignored and
        ''' the selection stays as it is.
        ''' </summary>
        Public Shadows Property SelectedIndex As Integer
            Get
                Return MyBase.SelectedIndex
            End Get
            Set(value As Integer)
                If value >= -1 AndAlso value < MyBase.Items.Count Then MyBase.SelectedIndex = value
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent SelectedIndexChanged(Me, New Telerik.WinControls.UI.Data.PositionChangedEventArgs(MyBase.SelectedIndex))
        End Sub
    End Class

End Namespace

Namespace Telerik.WinControls.UI.Data

    Public Class PositionChangedEventArgs
        Inherits EventArgs

        Public Sub New(position As Integer)
            Me.Position = position
        End Sub

        Public ReadOnly Property Position As Integer
    End Class

    Public Delegate Sub PositionChangedEventHandler(sender As Object, e As PositionChangedEventArgs)

End Namespace
