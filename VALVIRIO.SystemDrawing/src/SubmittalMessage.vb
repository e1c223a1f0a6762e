' Dialog that reports items moving between two paths, showing both file names as links and a count
' of existing items. The constructor formats the text in two passes and stores each full path on
' its link for the click handler to open.
Imports ST.StandardLibrary
Imports ST.SystemDrawing

Friend Class SubmittalMessage

#Region " Constructors "

    Public Sub New(ByVal root As Root, ByVal itemCount As Integer, ByVal existCount As Integer, ByVal fromPath As String, ByVal toPath As String)
        MyBase.New(root, False)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.InitializeForm()

        Me.initializeWindow(Me)

        ' Fills in the item count but writes literal {0} and {1} back in, so the name slots can be
        ' located before the names replace them.
        Dim linkText As String = String.Format(Me.getString("D0068F0001"), itemCount, "{0}", "{1}")

        Dim fromName As String = System.IO.Path.GetFileName(fromPath)
        Dim toName As String = System.IO.Path.GetFileName(toPath)

        Dim fromIndex As Integer = linkText.IndexOf("{0}")
        ' Shifts the second link by how much the first name is longer than its three-character
        ' placeholder, e.g. "a.txt" moves it 2 right; this assumes {0} comes before {1}.
        Dim toIndex As Integer = linkText.IndexOf("{1}") + (fromName.Length - "{0}".Length)

        Me._movingLinkLabel.Text = String.Format(linkText, fromName, toName)
        Me._movingLinkLabel.Links.Add(fromIndex, fromName.Length, fromPath)
        Me._movingLinkLabel.Links.Add(toIndex, toName.Length, toPath)

        Me._messageLabel.Text = String.Format(Me.getString("D0068F0002"), existCount)
    End Sub

#End Region

#Region " Event Methods "

    Private Sub _movingLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _movingLinkLabel.LinkClicked
        ' LinkData holds the full path stored in the constructor.
        System.Diagnostics.Process.Start(CStr(e.Link.LinkData))
    End Sub

#End Region

End Class
