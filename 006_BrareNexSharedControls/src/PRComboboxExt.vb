' Combines a combo box (cboData) and an action button (btnActions) into one control, and exposes
' the button's look, menu and placement and the combo's text as properties that pass straight
' through to those child controls. Panel1 sits between them as a spacer. Button clicks and
' drop-downs are raised again as this control's own events, with the control as sender. A size
' handler keeps the control's height equal to the combo box's height.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports ComponentFactory.Krypton.Toolkit

Public Class PRComboboxExt

#Region "Events"
    ''' <summary>
    ''' Shadows any base ButtonClicked event; raised for real clicks and also for drop-downs that
    ''' have nothing to show.
    ''' </summary>
    Public Shadows Event ButtonClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ButtonDropDown(ByVal sender As Object, ByVal e As ComponentFactory.Krypton.Toolkit.ContextPositionMenuArgs)

#End Region

#Region "Properties"


    <System.ComponentModel.DefaultValue(False)> _
    Public Property ButtonSplitter() As Boolean
        Get
            Return btnActions.Splitter
        End Get
        Set(ByVal value As Boolean)
            btnActions.Splitter = value
        End Set
    End Property

    Public Property ButtonImage() As System.Drawing.Image
        Get
            Return btnActions.Values.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            btnActions.Values.Image = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue("...")> _
    Public Property ButtonText() As String
        Get
            Return btnActions.Values.Text
        End Get
        Set(ByVal value As String)
            btnActions.Values.Text = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue("")> _
    Public Shadows Property Text() As String
        Get
            Return cboData.Text
        End Get
        Set(ByVal value As String)
            cboData.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The spacing is Panel1's width, the gap between the button and the combo box.
    ''' </summary>
    <System.ComponentModel.DefaultValue(5)> _
    Public Property ButtonSpacing() As Integer
        Get
            Return Panel1.Size.Width
        End Get
        Set(ByVal value As Integer)
            Panel1.Width = value
        End Set
    End Property

    Public Property ButtonContextMenu() As KryptonContextMenu
        Get
            Return btnActions.KryptonContextMenu
        End Get
        Set(ByVal value As KryptonContextMenu)
            btnActions.KryptonContextMenu = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(System.Windows.Forms.HorizontalAlignment), "Right")> _
    Public Property ButtonAlign() As System.Windows.Forms.HorizontalAlignment
        Get
            ' Any dock other than Left, such as Fill or None, reads back as Right.
            If btnActions.Dock = Windows.Forms.DockStyle.Left Then Return Windows.Forms.HorizontalAlignment.Left
            Return Windows.Forms.HorizontalAlignment.Right
        End Get
        Set(ByVal value As System.Windows.Forms.HorizontalAlignment)
            ' Panel1 docks to the same side as the button so it stays between button and combo;
            ' tab indexes swap so the leftmost control gets focus first.
            If value = Windows.Forms.HorizontalAlignment.Left Then
                btnActions.Dock = Windows.Forms.DockStyle.Left
                Panel1.Dock = Windows.Forms.DockStyle.Left
                btnActions.TabIndex = 0
                cboData.TabIndex = 1
            Else
                btnActions.Dock = Windows.Forms.DockStyle.Right
                Panel1.Dock = Windows.Forms.DockStyle.Right
                cboData.TabIndex = 0
                btnActions.TabIndex = 1
            End If
        End Set
    End Property

#End Region
 
#Region "Functions"

#End Region
 
#Region "Events"

    Private Sub btnActions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActions.Click
        RaiseEvent ButtonClicked(Me, e)
    End Sub

    Private Sub btnActions_DropDown(ByVal sender As System.Object, ByVal e As ComponentFactory.Krypton.Toolkit.ContextPositionMenuArgs) Handles btnActions.DropDown
        ' With no splitter and no context menu there is nothing to drop down, so this is reported
        ' as a plain click with empty args; otherwise subscribers receive the menu position args.
        If btnActions.Splitter = False AndAlso btnActions.KryptonContextMenu Is Nothing Then
            RaiseEvent ButtonClicked(Me, New System.EventArgs)
        Else
            RaiseEvent ButtonDropDown(Me, e)
        End If
    End Sub

    Protected Overrides Sub PRCombobox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Any error raised while resizing is ignored.
        On Error Resume Next
        ' Setting Me.Size raises SizeChanged again, and IsBusy blocks that re-entry. Height is
        ' forced only when the combo is taller than 20 pixels; for example, a combo 23 high makes
        ' the control 23 high whatever height was set.
        If IsBusy = False And cboData.Height > 20 Then
            IsBusy = True
            Me.Size = New System.Drawing.Size(Me.Width, cboData.Size.Height)
            IsBusy = False
        End If

    End Sub

#End Region

End Class
