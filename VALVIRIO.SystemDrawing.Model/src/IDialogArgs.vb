' Bundles what a dialog gets from its host: configuration, the image and license managers, the
' active document, help-topic wiring and a modeless flag.
Imports ST.Common
Imports System.Windows.Forms

Public Interface IDialogArgs
    ReadOnly Property AppConfig As AppConfig
    ReadOnly Property ImageManager As ImageManager
    ReadOnly Property LicenseManager As LicenseManager
    Property ActiveDocument As Document
    Sub SetHelpTopic(ByVal ctl As Control, ByVal TopicId As HelpTopicIDs)
    Property ModeLessOpen As Boolean
End Interface
