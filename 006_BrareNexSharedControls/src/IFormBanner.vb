''' <summary>
''' Contract for a form banner: a scrollable container plus caption and value positions, fonts,
''' colours and spacing.
''' </summary>
Public Interface IFormBanner
  ReadOnly Property BannerContainer() As ScrollableControl
  Property CaptionLeft() As Integer
  Property ValueLeft() As Integer
  Property CaptionFont() As System.Drawing.Font
  Property ValueFont() As System.Drawing.Font
  Property CaptionForeColor() As System.Drawing.Color
  Property ValueForeColor() As System.Drawing.Color
  Property SpaceSize() As Integer
End Interface
