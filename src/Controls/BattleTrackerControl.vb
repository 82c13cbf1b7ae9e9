Namespace Controls

Partial Public Class BattleTrackerControl
    Inherits UserControl

End Class

End Namespace
