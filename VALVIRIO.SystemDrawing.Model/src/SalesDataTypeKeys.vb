''' <summary>
''' 室外機プロパティの販売資料コンボの項目 (SelectedIndex)
''' </summary>
Public Enum SalesDataTypeKeys
    SDPartLoad = 0
    SDActural = 1
End Enum
