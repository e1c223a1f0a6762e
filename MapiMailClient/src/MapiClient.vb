' Sends mail through Outlook using late-bound COM calls. The constructor starts Outlook and logs
' on to its MAPI namespace. It then gathers the address book entries and the SMTP addresses of the
' session's accounts. Any failure is recorded in HasError and ErrorMessage instead of being
' thrown. NewMail relies on that state: it does nothing once HasError is set, otherwise it shows
' the NewEmail dialog and sends the result through the account matching the chosen sender.
' Terminate releases the COM objects kept in fields, and the shared check functions test
' semicolon-separated address text without using Outlook.
Imports System.Runtime.InteropServices
Imports System.Reflection

Imports VALVIRIO.SystemDrawing.Model
Imports MultiLanguageUtility

''' <summary>
''' MAPIを使用したメール送信クラス
''' </summary>
''' <remarks></remarks>
Public Class MapiClient

    ''' <summary>
    ''' 連絡先
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ContactEntity
        ''' <summary>
        ''' For a mailing list member, FullName holds the list name in brackets, such as "[ Sales
        ''' ]", rather than a person's name.
        ''' </summary>
        Public Property FullName As String = ""
        Public Property DisplayName As String = ""
        Public Property EmailAddress As String = ""

        'コンストラクタ
        Public Sub New(ByVal fullName As String, ByVal displayName As String, ByVal emailAddress As String)
            Me.FullName = fullName
            Me.DisplayName = displayName
            Me.EmailAddress = emailAddress

        End Sub
    End Class
    ''' <summary>
    ''' Filled once by the constructor and handed to the NewEmail dialog on every NewMail call.
    ''' </summary>
    Private OutlookContacts As List(Of ContactEntity)

    'アカウントリスト
    Private Property accountList As List(Of String) = Nothing
    ''' <summary>
    ''' Passed unchanged to the NewEmail dialog as its caller.
    ''' </summary>
    Protected _root As IDialogArgs = Nothing
    '変数定義
    Private outlookApp As Object = Nothing
    ''' <summary>
    ''' The application and namespace objects stay alive until Terminate releases them, because
    ''' NewMail still needs outlookApp.
    ''' </summary>
    Private mapiNameSpace As Object = Nothing
    Private mail As Object = Nothing
    Private accounts As Object = Nothing
    'エラーフラグ
    Public Property HasError As Boolean = False
    'エラーメッセージ
    Public Property ErrorMessage As String = ""
    '送信者
    Public Property MyMailAddress As String = ""
    '添付ファイル
    Public Property Attachement As String = ""

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="root">呼び出し元</param>
    ''' <param name="myMailAddress">自分のメールアドレス</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal root As IDialogArgs, ByVal myMailAddress As String, Optional ByVal attachment As String = "")
        '呼び出し元設定
        _root = root
        '初期化
        HasError = False
        ErrorMessage = ""
        Me.MyMailAddress = myMailAddress
        Attachement = attachment

        OutlookContacts = New List(Of ContactEntity)

        'アウトルックアプリケーションの起動
        Dim contact As Object = Nothing
        Dim personalFolder As Object = Nothing
        Try

            outlookApp = CreateObject("Outlook.Application")
            mapiNameSpace = outlookApp.getNamespace("MAPI")
            ' Missing.Value leaves the remaining optional logon arguments unset.
            mapiNameSpace.logon("", "", Missing.Value, Missing.Value)

            personalFolder = outlookApp.Session.GetDefaultFolder(10)  ' Contacts
            For Each contact In personalFolder.Items

                ' Only the two item classes named in the cases are read, so any other item in the
                ' contacts folder is skipped.
                Select Case contact.class
                    Case 40 '連絡先
                        ' Contacts without a first email address are left out, so the dialog lists
                        ' only entries it can address.
                        If contact.Email1Address.length > 0 Then
                            OutlookContacts.Add(New ContactEntity(contact.FullName, contact.Email1DisplayName, contact.Email1Address))
                        End If
                    Case 69 'メーリングリスト

                        ' 内部に登録されているメンバーを参照
                        For i As Integer = 1 To contact.MemberCount
                            ' GetMember is indexed from 1 up to MemberCount, which is why the loop
                            ' starts at 1.
                            Dim entry = contact.GetMember(i)
                            If entry.Address.length > 0 Then
                                OutlookContacts.Add(New ContactEntity("[ " & contact.DlName & " ]", entry.Name, entry.Address))
                            End If
                        Next

                End Select

            Next

            '送信可能なアカウントを取得
            accountList = New List(Of String)
            ' This collection is released in Finally, so NewMail later asks the session for its
            ' accounts again instead of reusing this field.
            accounts = outlookApp.Session.Accounts
            For Each oAccount As Object In accounts
                accountList.Add(oAccount.SmtpAddress)
            Next

            '初期選択を設定
            If accountList.Count > 0 Then
                ' The address passed to the constructor is replaced whenever the session has at
                ' least one account. It is kept only when no accounts are found.
                Me.MyMailAddress = accountList(0)
            End If

        Catch err As Exception
            ' The exception detail is dropped and a localized message is stored. Because HasError
            ' stays True, NewMail will not open the dialog.
            HasError = True
            ErrorMessage = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0117M0007")
        Finally
            ' contact still refers to the last item from the loop, so only that item is released
            ' here.
            If contact IsNot Nothing AndAlso Marshal.IsComObject(contact) Then Marshal.ReleaseComObject(contact)
            If personalFolder IsNot Nothing AndAlso Marshal.IsComObject(personalFolder) Then Marshal.ReleaseComObject(personalFolder)
            If Not accounts Is Nothing AndAlso Marshal.IsComObject(accounts) Then
                Marshal.ReleaseComObject(accounts)
                accounts = Nothing
            End If
        End Try

    End Sub


    ''' <summary>
    ''' 終了処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Terminate()
        '初期化
        Try

            ' Each release has its own Try, so a failure on mail still lets the namespace and the
            ' application be released. Each field is set to Nothing either way, so a second
            ' Terminate call finds nothing to release.
            Try
                If Not mail Is Nothing Then
                    Marshal.ReleaseComObject(mail)
                    mail = Nothing
                End If
            Catch Err As Exception
                mail = Nothing
            End Try
            Try
                If Not mapiNameSpace Is Nothing Then
                    Marshal.ReleaseComObject(mapiNameSpace)
                    mapiNameSpace = Nothing
                End If
            Catch Err As Exception
                mapiNameSpace = Nothing
            End Try
            Try
                If Not outlookApp Is Nothing Then
                    Marshal.ReleaseComObject(outlookApp)
                    outlookApp = Nothing
                End If
            Catch Err As Exception
                outlookApp = Nothing
            End Try

        Catch err As Exception
            HasError = True
            ErrorMessage = err.ToString
        End Try

    End Sub


    ''' <summary>
    ''' メールの作成
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub NewMail()
        '初期化
        If Not HasError Then

            ' ShowDialog blocks until the user closes the dialog, and nothing is sent unless it
            ' returns OK.
            Dim dialog As New NewEmail(_root, OutlookContacts, Me.accountList, MyMailAddress, Attachement)
            dialog.ShowDialog()
            If dialog.DialogResult = DialogResult.OK Then

                Try
                    mail = outlookApp.CreateItem(0)

                    mail.To = dialog.ToAddress
                    mail.CC = dialog.CcAddress
                    mail.BCC = dialog.BccAddress
                    mail.Subject = dialog.Subject
                    mail.Body = dialog.Body

                    ' Only one attachment path from the dialog is added. An empty path means no
                    ' attachment.
                    If dialog.Attachement.Length > 0 Then
                        mail.Attachments.Add(dialog.Attachement, 1)
                    End If

                    ' 送信可能なアドレスが直接指定されているかを確認する。
                    ' 一覧にない場合は、空を返す。
                    MyMailAddress = dialog.MyMailAddress
                    Dim mailAddress As String = MyMailAddress

                    ' アカウントを確認する。
                    Dim account As String = ""

                    For Each _account As String In accountList
                        If _account = mailAddress Then
                            account = _account
                            Exit For
                        End If
                    Next

                    If account.Length > 0 Then
                        For Each oAccount As Object In outlookApp.Session.Accounts
                            If oAccount.SmtpAddress = account Then
                                mail.SendUsingAccount = oAccount
                                Exit For
                            End If
                        Next
                        ' The mail is sent only when a matching account was found. If the matching
                        ' Outlook account object is not found, it is sent without setting
                        ' SendUsingAccount.
                        mail.Send()
                    Else
                        HasError = True
                        ErrorMessage = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("E0001M0000")
                        ' The "$1" placeholder in the resource text is replaced with the rejected
                        ' sender address.
                        ErrorMessage = ErrorMessage.Replace("$1", MyMailAddress)
                    End If

                Catch err As Exception
                    ' HasError is never cleared afterwards, so later NewMail calls on this
                    ' instance do nothing.
                    HasError = True
                    ErrorMessage = err.ToString
                End Try

            End If
        End If

    End Sub

    ''' <summary>
    ''' メールアドレスの入力チェック
    ''' </summary>
    ''' <param name="mailAddress">メールアドレス。セパレータはセミコロンで複数指定可</param>
    ''' <returns>正しい場合True</returns>
    ''' <remarks></remarks>
    Public Shared Function MailInputCheck(ByVal mailAddress As String) As Boolean
        Dim isInputOK As Boolean = True
        ' Blank or whitespace-only input counts as valid, so an empty To or CC field passes.
        If (mailAddress.Trim().Length > 0) Then
            Dim mailAddrs() As String = Split(mailAddress, ";")
            For i = 0 To mailAddrs.Length - 1
                If Not MailAddressFormatCheck(mailAddrs(i)) Then
                    isInputOK = False
                    Exit For
                End If
            Next
        End If

        Return isInputOK
    End Function
    ''' <summary>
    ''' メールアドレス入力チェック
    ''' </summary>
    ''' <param name="mailAddress">メールアドレス</param>
    ''' <returns>正ならTrue</returns>
    ''' <remarks></remarks>
    Public Shared Function MailAddressFormatCheck(ByVal mailAddress As String) As Boolean
        Dim isInputOK As Boolean = True
        If (mailAddress.Trim().Length > 0) Then
            Dim r As Boolean = True
            ' r is always True, so this condition holds exactly when InStr finds no "@". InStr is
            ' 1-based and returns 0 when the character is absent.
            If r = (InStr(mailAddress, "@") < 1) Then
                isInputOK = False
            ElseIf r = (InStr(mailAddress, ".") < 1) Then
            End If
        End If
        ' Only the presence of "@" can turn the result False. For example, "user.example" gives
        ' False, while "a@b" gives True.
        Return isInputOK
    End Function
End Class
