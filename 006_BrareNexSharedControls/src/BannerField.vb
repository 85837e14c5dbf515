''' <summary>
''' Shows one caption and value pair on the parent banner as two auto-sized transparent labels
''' placed at a fixed vertical position. Assigning Caption or Value rebuilds the labels through
''' UpdateControls. The labels are created on first use and are removed and disposed once the pair
''' has nothing to show. All fields share Parent.ValueLeft as the value column. A field whose
''' caption would overlap that column pushes it right, so later updates line values up after the
''' widest caption.
''' </summary>
Public Class BannerField
    Private _Caption As String = ""
    ''' <summary>
    ''' "-1" is a sentinel meaning no value has been assigned yet; while it holds, the value label
    ''' shows DefaultValue instead.
    ''' </summary>
    Private _Value As String = "-1"
    Private _DefaultValue As String
    Private _lblCaption As Label
    Private _lblValue As Label
    Private Parent As IFormBanner
    Private _Top As Integer
    Property ResetOnNew As Boolean = False

    ''' <summary>
    ''' This constructor does not call UpdateControls, so no labels exist until Caption or Value is
    ''' assigned.
    ''' </summary>
    Public Sub New(ByVal _Parent As IFormBanner, ByVal mTop As Integer)
        Parent = _Parent
        _DefaultValue = "<Not known yet>"
        _lblCaption = Nothing
        lblValue = Nothing
        _Top = mTop
    End Sub
    ''' <summary>
    ''' mValue defaults to the "-1" sentinel, so the default text is shown until a real value is
    ''' assigned.
    ''' </summary>
    Public Sub New(ByVal _Parent As IFormBanner, ByVal mTop As Integer, ByVal mCaption As String, ByVal mDefaultValue As String, Optional ByVal mValue As String = "-1")
        Me.New(_Parent, mTop)
        _Caption = mCaption
        _DefaultValue = mDefaultValue
        _Value = mValue
        UpdateControls()
    End Sub
    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal Value As String)
            _Caption = Value
            UpdateControls()
        End Set
    End Property
    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal Value As String)
            _Value = Value
            UpdateControls()
        End Set
    End Property
    Public Property DefaultValue() As String
        Get
            Return _DefaultValue
        End Get
        Set(ByVal Value As String)
            ' This setter does not refresh the labels, so a new default appears only on the next
            ' Caption or Value assignment.
            _DefaultValue = Value
        End Set
    End Property
    Public ReadOnly Property Top() As Integer
        Get
            Return _Top
        End Get
    End Property
    Friend Property lblCaption() As Label
        Get
            Return _lblCaption
        End Get
        Set(ByVal value As Label)
            _lblCaption = value
        End Set
    End Property
    Friend Property lblValue() As Label
        Get
            Return _lblValue
        End Get
        Set(ByVal value As Label)
            _lblValue = value
        End Set
    End Property

    Private Sub UpdateControls()
        Dim Visible As Boolean = False
        '_Caption & (_Value or _DefaultValue)
        If _Caption <> "" And (_Value <> "" Or _DefaultValue <> "") Then Visible = True
        If Visible Then
            If lblCaption Is Nothing Then
                lblCaption = New Label With {.BackColor = Color.Transparent, .AutoSize = True}
                Parent.BannerContainer.Controls.Add(lblCaption)
                lblCaption.Visible = True
            End If
            lblCaption.Left = Parent.CaptionLeft
            lblCaption.Top = _Top
            lblCaption.Font = Parent.CaptionFont
            lblCaption.ForeColor = Parent.CaptionForeColor
            lblCaption.UseMnemonic = False
            lblCaption.Text = _Caption
            ' Width is read after Text is set, so it reflects the auto-sized caption. For example,
            ' left 10, width 60 and SpaceSize 5 give 75, which replaces a shared ValueLeft of 70.
            Dim nwLeft As Integer = lblCaption.Left + lblCaption.Width + Parent.SpaceSize
            ' ValueLeft only ever grows here, and only this field's value label is moved now;
            ' other fields move when they next update.
            If nwLeft > Parent.ValueLeft Then Parent.ValueLeft = nwLeft
            If lblValue Is Nothing Then
                lblValue = New Label With {.BackColor = Color.Transparent, .AutoSize = True}
                Parent.BannerContainer.Controls.Add(lblValue)
                lblValue.Visible = True
            End If
            lblValue.Top = _Top
            ' Keeps the value label drawn above the caption label when the two overlap.
            lblValue.BringToFront()
            lblValue.Left = Parent.ValueLeft
            lblValue.Font = Parent.ValueFont
            lblValue.ForeColor = Parent.ValueForeColor
            lblValue.UseMnemonic = False
            lblValue.Text = _Value
            If _Value = "-1" Then lblValue.Text = _DefaultValue
        Else
            ' Both labels are always created together, so checking the caption label alone is
            ' enough before removing and disposing both.
            If lblCaption IsNot Nothing Then
                Parent.BannerContainer.Controls.Remove(lblCaption)
                Parent.BannerContainer.Controls.Remove(lblValue)
                lblCaption.Dispose()
                lblValue.Dispose()
                lblCaption = Nothing
                lblValue = Nothing
            End If
        End If
    End Sub

End Class
