' Wraps an entity's ObjectId and hands it to CadPageObjectBase; only this assembly creates one.
Imports Teigha.DatabaseServices

''' <summary>
''' CADページデータのエンティティ1つを表します
''' </summary>
Public Class CadEntityInfo : Inherits CadPageObjectBase

    Friend Sub New(objectId As ObjectId)
        MyBase.New(objectId)
    End Sub

End Class
