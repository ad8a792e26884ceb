' Stand-in for the Telerik WinForms controls (which cannot be had here), written from the
' program's calls: the element tree that the designer code reaches through GetChildAt, the
' message box and the theme component. Only the members the program uses are declared.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Namespace Telerik.WinControls

    Public Enum GradientStyles
        Solid = 0
        Linear = 1
    End Enum

    ''' <summary>
    ''' Element of a control's element tree. GetChildAt(1) gives a BorderPrimitive and any other
    ''' index a FillPrimitive, created on first use and kept per element.
    ''' </summary>
    Public Class RadElement
        Private ReadOnly _children As New Dictionary(Of Integer, RadElement)

        ''' <summary>The control the tree belongs to (colours set on the tree are applied to it).</summary>
        Friend ReadOnly Owner As Control

        Friend Sub New(owner As Control)
            Me.Owner = owner
        End Sub

        Public Function GetChildAt(index As Integer) As RadElement
            Dim child As RadElement = Nothing
            If Not _children.TryGetValue(index, child) Then
                If index = 1 Then
                    child = New Primitives.BorderPrimitive(Owner)
                Else
                    child = New Primitives.FillPrimitive(Owner)
                End If
                _children(index) = child
            End If
            Return child
        End Function
    End Class

    Public Class VisualElement
        Inherits RadElement

        Private _backColor As Color

        Friend Sub New(owner As Control)
            MyBase.New(owner)
        End Sub

        ''' <summary>Also becomes the owning control's BackColor, unless fully transparent.</summary>
        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value
                If Owner IsNot Nothing AndAlso value.A <> 0 Then Owner.BackColor = value
            End Set
        End Property
    End Class

    Public Enum RadMessageIcon
        None = 0
        Info = 1
        Question = 2
        Exclamation = 3
        [Error] = 4
    End Enum

    Public Class RadMessageBoxForm
        Inherits Form

        Friend Sub New()
        End Sub
    End Class

    ''' <summary>Forwards to the WinForms MessageBox.</summary>
    Public NotInheritable Class RadMessageBox
        Private Shared ReadOnly _instance As New RadMessageBoxForm()

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Instance As RadMessageBoxForm
            Get
                Return _instance
            End Get
        End Property

        ''' <summary>Themes are not available here; the name is ignored.</summary>
        Public Shared Sub SetThemeName(themeName As String)
        End Sub

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons,
                                    icon As RadMessageIcon, detailsText As String) As DialogResult
            Return MessageBox.Show(text, caption, buttons, MessageBoxIcon.Information)
        End Function
    End Class

End Namespace

Namespace Telerik.WinControls.Primitives

    Public Class FillPrimitive
        Inherits VisualElement

        Friend Sub New(owner As Control)
            MyBase.New(owner)
        End Sub

        Public Property BackColor2 As Color
        Public Property GradientStyle As GradientStyles
        Public Property GradientPercentage2 As Single
    End Class

    Public Class BorderPrimitive
        Inherits VisualElement

        Friend Sub New(owner As Control)
            MyBase.New(owner)
        End Sub

        Public Property LeftWidth As Single
        Public Property TopWidth As Single
        Public Property RightWidth As Single
        Public Property BottomWidth As Single
        Public Property BorderDashStyle As System.Drawing.Drawing2D.DashStyle
    End Class

End Namespace

Namespace Telerik.WinControls.Themes

    Public Class TelerikMetroTheme
        Inherits System.ComponentModel.Component
    End Class

End Namespace
