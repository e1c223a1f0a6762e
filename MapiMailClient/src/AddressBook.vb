' Lets the user pick mail recipients from a contact list and returns the edited To, Cc and Bcc
' texts through ToAddress, CcAddress and BccAddress, with DialogResult OK. Contacts fill a grid,
' and the selected contact's email can be appended to any of the three recipient fields. Each
' field is kept in one format by a round trip: rebuildMailAddress parses the semicolon-separated
' text into a list, and reformatText writes that list back joined by "; ". The lists are rebuilt
' from the text boxes before every change, so the text boxes hold the real state. OK stays enabled
' only while the To box has non-blank text.
Imports VALVIRIO.SystemDrawing.Model
Imports MapiMailClient.MapiClient

Public Class AddressBook
    Inherits VALVIRIO.SystemDrawing.Model.DialogBaseBase


    ''' <summary>
    ''' The values are used directly as grid column indexes, so the contact fields sit in columns 1
    ''' to 3.
    ''' </summary>
    Public Enum Cols
        FullName = 1
        DisplayName = 2
        EmailAddress = 3

    End Enum

    Private outlookContacts As List(Of ContactEntity)
    ''' <summary>
    ''' These are scratch lists. They are replaced and refilled from the matching text box each time
    ''' they are used.
    ''' </summary>
    Private toList As List(Of String) = Nothing
    Private ccList As List(Of String) = Nothing
    Private bccList As List(Of String) = Nothing


    ''' <summary>
    ''' These stay empty unless okButton_Click gets past its empty-To check.
    ''' </summary>
    Public Property ToAddress As String = ""
    Public Property CcAddress As String = ""
    Public Property BccAddress As String = ""

    Public Sub New(ByVal root As IDialogArgs, ByVal contacts As List(Of ContactEntity), ByVal toText As String, ByVal ccText As String, ByVal bccText As String)
        MyBase.New(root)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        initializeWindow(Me)

        outlookContacts = contacts

        Me.addressGrid.Cols(Cols.FullName).Caption = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0118F0001")
        Me.addressGrid.Cols(Cols.DisplayName).Caption = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0118F0002")
        Me.addressGrid.Cols(Cols.EmailAddress).Caption = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0118F0003")

        Me.ToAddress = ""
        Me.CcAddress = ""
        Me.BccAddress = ""

        toList = New List(Of String)
        rebuildMailAddress(toList, toText)
        reformatText(Me.toTextBox, toList)

        ccList = New List(Of String)
        rebuildMailAddress(ccList, ccText)
        reformatText(Me.ccTextBox, ccList)

        bccList = New List(Of String)
        rebuildMailAddress(bccList, bccText)
        reformatText(Me.bccTextBox, bccList)

        ' Row 0 is the fixed header. Setting Count to 1 drops any data rows, so after each Add the
        ' new row's index is Count - 1.
        Me.addressGrid.Rows.Fixed = 1
        Me.addressGrid.Rows.Count = 1
        For Each contact As ContactEntity In outlookContacts
            Me.addressGrid.Rows.Add()
            Dim rowIndex As Integer = Me.addressGrid.Rows.Count - 1
            Me.addressGrid(rowIndex, Cols.FullName) = contact.FullName
            Me.addressGrid(rowIndex, Cols.DisplayName) = contact.DisplayName
            Me.addressGrid(rowIndex, Cols.EmailAddress) = contact.EmailAddress
        Next
        ' The add buttons are usable only when at least one contact row exists below the header.
        Dim listExist As Boolean = If(Me.addressGrid.Rows.Count > 1, True, False)
        Me.toButton.Enabled = listExist
        Me.ccButton.Enabled = listExist
        Me.bccButton.Enabled = listExist
        Me._okButton.Enabled = Me.toTextBox.Text.Trim.Length > 0
    End Sub

    Private Sub toButton_Click(sender As System.Object, e As System.EventArgs) Handles toButton.Click
        toList = New List(Of String)
        ' Reparsing the current text first keeps the user's typed edits, minus blank, duplicate or
        ' rejected entries, before the selected address is appended.
        rebuildMailAddress(toList, Me.toTextBox.Text)
        addMailAddress(toList)
        reformatText(Me.toTextBox, toList)
        Me._okButton.Enabled = Me.toTextBox.Text.Trim.Length > 0
    End Sub

    Private Sub ccButton_Click(sender As System.Object, e As System.EventArgs) Handles ccButton.Click
        ccList = New List(Of String)
        rebuildMailAddress(ccList, Me.ccTextBox.Text)
        addMailAddress(ccList)
        reformatText(Me.ccTextBox, ccList)
    End Sub

    Private Sub bccButton_Click(sender As System.Object, e As System.EventArgs) Handles bccButton.Click
        bccList = New List(Of String)
        rebuildMailAddress(bccList, Me.bccTextBox.Text)
        addMailAddress(bccList)
        reformatText(Me.bccTextBox, bccList)
    End Sub

    Private Sub okButton_Click(sender As System.Object, e As System.EventArgs) Handles _okButton.Click
        toList = New List(Of String)
        rebuildMailAddress(toList, Me.toTextBox.Text)
        reformatText(Me.toTextBox, toList)

        ccList = New List(Of String)
        rebuildMailAddress(ccList, Me.ccTextBox.Text)
        reformatText(Me.ccTextBox, ccList)

        bccList = New List(Of String)
        rebuildMailAddress(bccList, Me.bccTextBox.Text)
        reformatText(Me.bccTextBox, bccList)

        ' If every To entry was rejected, the dialog stays open with OK disabled and focus on the
        ' To box.
        If Me.toTextBox.Text.Length = 0 Then
            Me._okButton.Enabled = False
            Me.toTextBox.Focus()
            Return
        End If

        Me.ToAddress = Me.toTextBox.Text
        Me.CcAddress = Me.ccTextBox.Text
        Me.BccAddress = Me.bccTextBox.Text

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub toTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles toTextBox.TextChanged
        Me._okButton.Enabled = Me.toTextBox.Text.Trim.Length > 0
    End Sub

    ''' <summary>
    ''' Appends to the given list in order of first occurrence. It skips blank pieces, exact
    ''' duplicates of entries already in the list, and pieces that MailInputCheck rejects.
    ''' </summary>
    Private Sub rebuildMailAddress(ByVal list As List(Of String), ByVal mailGroupText As String)
        Dim splits() As String = Split(mailGroupText, ";")
        For Each item As String In splits
            Dim trimedText As String = Trim(item)
            If trimedText.Length > 0 AndAlso list.Contains(trimedText) = False Then
                If MapiClient.MailInputCheck(trimedText) = True Then
                    list.Add(trimedText)
                End If
            End If
        Next
    End Sub

    Private Sub addMailAddress(ByVal list As List(Of String))
        ' Only the first row of the grid selection is used. A selection on the header row or
        ' outside the data rows adds nothing.
        Dim rowIndex As Integer = Me.addressGrid.Selection.r1
        If rowIndex < Me.addressGrid.Rows.Fixed OrElse rowIndex >= Me.addressGrid.Rows.Count Then
            Return
        End If
        ' Unlike typed text, this grid value is neither trimmed nor passed to MailInputCheck here.
        ' It is still checked on the next rebuild.
        Dim address As String = Me.addressGrid(rowIndex, Cols.EmailAddress)
        If list.Contains(address) = False Then
            list.Add(address)
        End If
    End Sub

    Private Sub reformatText(ByVal ctrl As TextBox, ByVal list As List(Of String))
        ctrl.Text = String.Join("; ", list)
    End Sub

    Private Sub addressGrid_Click(sender As Object, e As EventArgs) Handles addressGrid.Click

    End Sub

    ''' <summary>
    ''' A double-click does the same as toButton: it appends the selected contact to the To field.
    ''' </summary>
    Private Sub addressGrid_DoubleClick(sender As Object, e As EventArgs) Handles addressGrid.DoubleClick
        toList = New List(Of String)
        rebuildMailAddress(toList, Me.toTextBox.Text)
        addMailAddress(toList)
        reformatText(Me.toTextBox, toList)
        Me._okButton.Enabled = Me.toTextBox.Text.Trim.Length > 0

    End Sub
End Class
