' Selects the two tracker output targets: Obs or HtmlWidget.
Namespace Controls

Public Enum TrackerOutputMode
    Obs
    HtmlWidget
End Enum

End Namespace
