''' <summary>
''' Property modes fall in three blocks: none is 0, Project to DesignCondition run 4 to 7, and
''' Quotation to FromSystemSelection run 100 to 106.
''' </summary>
Public Enum PropertyMode

    none

    Project = 4
    System

    Room

    ''' <summary>
    ''' 設計条件
    ''' </summary>
    ''' <remarks></remarks>
    DesignCondition

    Quotation = 100
    Design
    DragDrop
    Revision
    Copy
    FromLayerSelection
    FromSystemSelection

End Enum
