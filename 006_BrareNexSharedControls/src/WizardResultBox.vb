''' <summary>
''' Shows a wizard outcome in the panel panResult, whose header colour, body colour, border and
''' watermark follow the result kind, with the message in lblResult. Setting Result or calling any
''' ShowResult overload goes through DisplayResult, which uses the default text for Success, Errors
''' or Warnings unless custom text is passed. The constructor calls DisplayResult once, so a new box
''' shows the Success style and text. The control-added and control-removed handlers keep panResult
''' behind every other control.
''' </summary>
Public Class WizardResultBox

#Region " Enumerations "
    Public Enum WizardResultEnum
        Success
        Errors
        Warnings
        Info
        Tip
    End Enum
#End Region

#Region " Private Variables "
    ''' <summary>
    ''' Defaults to Success, so the constructor's DisplayResult call shows the success style and
    ''' message.
    ''' </summary>
    Private _Result As WizardResultEnum = WizardResultEnum.Success

    ''' <summary>
    ''' DisplayResult reads these default messages only when no custom text is given, and changing
    ''' one does not refresh the label until the display runs again.
    ''' </summary>
    Private _SuccessString As String = "The wizard has completed successfully."
    Private _ErrorString As String = "An error occurred while performing the requested actions:"
    Private _WarningString As String = "The wizard has completed, but one or more warnings have occurred."
#End Region

#Region " Constructor and New Properties "
    Public Sub New()
      MyBase.new()
      InitializeComponent()
      ' Title writes straight through to the panel header text and has no backing field.
      Me.Title = "Wizard Result"
      DisplayResult()
    End Sub

    ''' <summary>
    ''' Setting Result redisplays with that kind's default message, replacing any custom text shown
    ''' by ShowResult.
    ''' </summary>
    Public Property Result() As WizardResultEnum
      Get
        Return _Result
      End Get
      Set(ByVal value As WizardResultEnum)
        _Result = value
        DisplayResult()
      End Set
    End Property
    Public Property Title() As String
      Get
        Return Me.panResult.HeaderText
      End Get
      Set(ByVal value As String)
        Me.panResult.HeaderText = value
      End Set
    End Property
    Public Property SuccessString() As String
      Get
        Return _SuccessString
      End Get
      Set(ByVal value As String)
        _SuccessString = value
      End Set
    End Property
    Public Property ErrorString() As String
      Get
        Return _ErrorString
      End Get
      Set(ByVal value As String)
        _ErrorString = value
      End Set
    End Property
    Public Property WarningString() As String
      Get
        Return _WarningString
      End Get
      Set(ByVal value As String)
        _WarningString = value
      End Set
    End Property
    Private Sub DisplayResult(Optional ByVal strMsg As String = "-1")
      'If strMsg is not specifically specified, look in one of the result type
      'message variables based on the type of result being displayed
      If strMsg = "-1" Then
        If Result = WizardResultEnum.Success Then
          strMsg = _SuccessString
        ElseIf Result = WizardResultEnum.Errors Then
          strMsg = _ErrorString
        ElseIf Result = WizardResultEnum.Warnings Then
          strMsg = _WarningString
        Else
          ' Info and Tip have no default message and show an empty label unless text is passed.
          strMsg = String.Empty
        End If
      End If

      ' A value outside these five cases leaves the previous colours and watermark in place.
      If Result = WizardResultEnum.Success Then
        Me.panResult.HeaderBrush.Color = System.Drawing.Color.MediumSeaGreen
        Me.panResult.BodyBrush.Color = System.Drawing.Color.FromArgb(200, 255, 200)
        Me.panResult.Watermark = Images.Ok(128)
      ElseIf Result = WizardResultEnum.Errors Then
        Me.panResult.HeaderBrush.Color = System.Drawing.Color.Salmon
        Me.panResult.BodyBrush.Color = System.Drawing.Color.FromArgb(255, 200, 200)
        Me.panResult.Watermark = My.Resources.imgError_128.ToBitmap
      ElseIf Result = WizardResultEnum.Warnings Then
        Me.panResult.HeaderBrush.Color = System.Drawing.Color.FromArgb(192, 192, 0)
        Me.panResult.BodyBrush.Color = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.panResult.Watermark = Images.Warning(128)
      ElseIf Result = WizardResultEnum.Info Then
        Me.panResult.HeaderBrush.Color = System.Drawing.Color.CornflowerBlue
        Me.panResult.BodyBrush.Color = System.Drawing.Color.AliceBlue
        Me.panResult.Watermark = My.Resources.imgInfo_128.ToBitmap()
      ElseIf Result = WizardResultEnum.Tip Then
        Me.panResult.HeaderBrush.Color = System.Drawing.Color.Yellow
        Me.panResult.BodyBrush.Color = System.Drawing.Color.LightYellow
        Me.panResult.Watermark = My.Resources.imgTip_128.ToBitmap()
      End If
      ' The border always copies the header colour, so each case sets only the header and body.
      Me.panResult.BorderPen.Color = Me.panResult.HeaderBrush.Color
      Me.lblResult.Text = strMsg
    End Sub
#End Region

#Region " Public Methods "
    Public Sub ShowResult(ByVal Res As WizardResultEnum, ByVal strCustom As String)
      ' Writes the field rather than the Result property, so DisplayResult runs once with the
      ' custom text.
      Me._Result = Res
      DisplayResult(strCustom)
    End Sub
    ''' <summary>
    ''' Uses the success style with caller text in place of SuccessString.
    ''' </summary>
    Public Sub ShowResult(ByVal strSuccess As String)
      ShowResult(WizardResultEnum.Success, strSuccess)
    End Sub
    Public Sub ShowResult(ByVal ex As Exception)
      'Set the error message text
      Dim strErrorMessage As String
      strErrorMessage = Me._ErrorString
      ' The blank-line separator is added only when ErrorString has visible text; otherwise the
      ' message starts with ex.Message.
      If strErrorMessage.Trim <> "" Then
        strErrorMessage &= vbCrLf & vbCrLf
      End If
      ' For example, the default text, a blank line, then ex.Message, a blank line and "Source:  "
      ' followed by ex.Source.
      strErrorMessage &= ex.Message & vbCrLf & vbCrLf & "Source:  " & ex.Source

      'Display the exception in the found message box
      ShowResult(WizardResultEnum.Errors, strErrorMessage)
    End Sub
#End Region

    Private Sub Me_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
      ' Each added control comes to the front and the panel goes to the back, so the panel stays
      ' the backdrop.
      Me.panResult.SendToBack()
      e.Control.BringToFront()
    End Sub
    Private Sub Me_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlRemoved
      ' Keeps the panel at the back after a removal as well.
      Me.panResult.SendToBack()
    End Sub
End Class
