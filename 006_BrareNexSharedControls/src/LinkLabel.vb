' Extends the Windows Forms link label so the link text turns a configurable hover color while the
' mouse is over it and goes back to the remembered link color when the mouse leaves.
Imports System.Drawing
Imports System.Windows.Forms

<System.Drawing.ToolboxBitmap("E:\Projects.NET\BrareNex.NET\SharedControls\Resources\LinkLabel.png")> _
Public Class LinkLabel
    Inherits System.Windows.Forms.LinkLabel

    Private _LinkColor As Color
    Private _HoverColor As Color = Color.Red

    Public Sub New()
        _LinkColor = MyBase.LinkColor
    End Sub

    Public Shadows Property LinkColor() As Color
        Get
            Return MyBase.LinkColor
        End Get
        Set(ByVal Value As Color)
            MyBase.LinkColor = Value
            ' Keeping this private copy lets MouseLeave restore the color after MouseEnter has
            ' overwritten the base value.
            _LinkColor = Value
        End Set
    End Property

    Public Property HoverColor() As Color
        Get
            Return _HoverColor
        End Get
        Set(ByVal value As Color)
            _HoverColor = value
        End Set
    End Property

    Private Sub LinkLabels_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter
        MyBase.LinkColor = _HoverColor
    End Sub

    Private Sub LinkLabels_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave
        MyBase.LinkColor = _LinkColor
    End Sub


End Class
