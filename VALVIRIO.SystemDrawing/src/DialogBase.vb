' Base dialog constructors pass a Root or dialog arguments on to DialogBaseBase. Only the Root
' constructor also stores the root in _root. The _document property reads and writes _adoc.
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class DialogBase
  Inherits DialogBaseBase


  Protected _root As Root

  Protected Property _document As Document
    Get
      Return _adoc
    End Get
    Set(value As Document)
      _adoc = value
    End Set
  End Property
  Public Sub New()

  End Sub

  Public Sub New(root As Root, Optional ByVal colorDesigned As Boolean = False)
    MyBase.New(root, colorDesigned)
    _root = root
  End Sub

  Public Sub New(idlgArgs As VALVIRIO.SystemDrawing.Model.IDialogArgs)
    MyBase.New(idlgArgs)
  End Sub
End Class
