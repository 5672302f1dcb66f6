''' <summary>
''' Help file and topic ids the forms give their HelpProvider. frmBas sets HELPNAMESPACE at start-up;
''' the ids are passed to SetHelpKeyword (as their number) with HelpNavigator.TopicId.
''' </summary>
Module HelpConstants

    Public HELPNAMESPACE As String = ""

    Public Enum Screen
        SITEEFFECTS = 16
    End Enum

End Module

Public Enum help_views
    INTENSITIES = 2
End Enum

Public Enum ContextIds
    PeligroSismicidad = 5
End Enum
