' Derives from MonthCalendar with no new members, only a toolbox bitmap.
Imports System.Windows.Forms
Imports ZenneNo.EnumType
Imports ZenneNo.Intfs

Namespace Forms
<ToolboxBitmap(GetType(System.Windows.Forms.MonthCalendar))> _
Public Class MonthCalendarExBase
    Inherits MonthCalendar

End Class
End Namespace
