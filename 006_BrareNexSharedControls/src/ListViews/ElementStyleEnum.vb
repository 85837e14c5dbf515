' Style names grouped into numeric blocks by prefix: bg_ from 10, text_ from 20, alert_ from 30.
Namespace ListViews
Public Enum ElementStyleEnum
  Normal
  bg_primary = 10
  bg_success
  bg_info
  bg_danger
  bg_warning
  text_primary = 20
  text_success
  text_info
  text_danger
  text_warning
  text_muted = 29
  alert_primary = 30
  alert_success
  alert_info
  alert_danger
  alert_warning
End Enum
End Namespace
