''' <summary>
''' Installation types numbered 1 to 3, with None set apart at -1.
''' </summary>
Public Enum InstallationTypeKeys
    None = -1
    天吊り = 1
    床置き = 2
    壁掛け = 3
End Enum
