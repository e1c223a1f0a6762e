' Localized texts are applied to a ribbon main window by reading resource IDs from each element's
' Tag and looking them up through the ResourceUtility singleton, which setResource must load
' first. initializeWindow walks the nested Controls tree. initializeControl picks a setControl
' overload by runtime type. Several overloads call initializeControl again on their children, so
' ribbon menus, tabs, groups, buttons and grid columns are reached through their parents.
' initializeC1Ribbon walks a ribbon directly, whatever the parents' Tags hold.
Imports C1.Win.C1Ribbon
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid


Public Class BaseMainWindow
    Inherits C1RibbonForm


    ''' <summary>
    ''' リソースの取得できない項目に設定する値。
    ''' </summary>
    Public Const RESOURCE_VALUE_NONE As String = "----"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' 言語リソースを切り替えます。
    ''' </summary>
    Protected Sub setResource(ByVal languageName As String)
        ' Only the loaded resource changes here; texts already on screen stay until
        ' initializeWindow or initializeC1Ribbon runs again.
        Dim eval As ResourceUtility.LanguageResources
        eval = ResourceUtility.GetInstance().ConvertStringToResourceEnum(languageName)
        ResourceUtility.GetInstance().LoadLanguageResource(eval)
    End Sub

    ''' <summary>
    ''' 言語リソースファイルを更新します。
    ''' </summary>
    Protected Sub writeLanguageFile()
        ResourceUtility.GetInstance().WriteLanguageFile("")
    End Sub

    ''' <summary>
    ''' ソースコード作成のため、言語リソースファイルを開きます。
    ''' </summary>
    Protected Function readLanguageFile() As String
        Return ResourceUtility.GetInstance().ReadLanguageFile("")
    End Function

    ''' <summary>
    ''' Resourceから文字列を取得します。
    ''' </summary>
    ''' <param name="id">ID</param>
    ''' <returns>読み込まれた文字列。</returns>
    Protected Function getString(ByVal id As String) As String
        Dim tmp As String

        ' An empty ID gives an empty string, which callers treat as "leave the text alone".
        If String.IsNullOrEmpty(id) Then
            Return String.Empty
        End If

        tmp = ResourceUtility.GetInstance().GetString(id)

        ' A missing resource gives the placeholder rather than empty, so a Tag "lblName" with no
        ' entry still overwrites the label with "----", while a Tag of Nothing leaves it
        ' unchanged.
        If String.IsNullOrEmpty(tmp) Then
            Return RESOURCE_VALUE_NONE
        Else
            Return tmp
        End If
    End Function


#Region "初期化"

    ''' <summary>
    ''' フォーム内の全てのコントロールにResourceの値を設定します。
    ''' 対象コントロールは、Control.Tagに対象のResourceのIDを設定する必要があり
    ''' ます。
    ''' </summary>
    Protected Sub initializeWindow(ByVal container As Control)
        ' Each recursion level has its own Try, so an exception shows a message and stops only the
        ' rest of that container's children. A child with children is passed to initializeControl
        ' here and again at the top of the nested call, receiving the same text twice.
        Try
            initializeControl(container)

            For Each control As Control In container.Controls
                initializeControl(control)
                If control.Controls.Count > 0 Then
                    initializeWindow(control)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' コントロールにResourceの値を設定します。
    ''' 対象コントロールは、Control.Tagに対象のResourceのIDを設定する必要があり
    ''' ます。
    ''' </summary>
    Public Sub initializeControl(ByVal ctrl As Object)
        ' ctrl is Object, so Tag is read by late binding and any non-string Tag is converted to
        ' String on the way in.
        Dim str As String = getString(ctrl.Tag)

        ' Derived types are tested before the final Control branch, which must stay last or the
        ' specific overloads would never be reached. Children of a ribbon, docking tab or grid are
        ' visited only when the parent's own Tag resolves to a non-empty string, including the
        ' placeholder.
        If Not String.IsNullOrEmpty(str) Then
            If TypeOf ctrl Is Form Then
                setControl(CType(ctrl, Form), str)
            ElseIf TypeOf ctrl Is Label Then
                setControl(CType(ctrl, Label), str)
            ElseIf TypeOf ctrl Is Button Then
                setControl(CType(ctrl, Button), str)
            ElseIf TypeOf ctrl Is C1DockingTab Then
                setControl(CType(ctrl, C1DockingTab), str)
            ElseIf TypeOf ctrl Is C1Ribbon Then
                setControl(CType(ctrl, C1Ribbon), str)
            ElseIf TypeOf ctrl Is RibbonApplicationMenu Then
                setControl(CType(ctrl, RibbonApplicationMenu), str)
            ElseIf TypeOf ctrl Is RibbonButton Then
                setControl(CType(ctrl, RibbonButton), str)
            ElseIf TypeOf ctrl Is RibbonTab Then
                setControl(CType(ctrl, RibbonTab), str)
            ElseIf TypeOf ctrl Is RibbonGroup Then
                setControl(CType(ctrl, RibbonGroup), str)
            ElseIf TypeOf ctrl Is C1FlexGrid Then
                setControl(CType(ctrl, C1FlexGrid), str)
            ElseIf TypeOf ctrl Is Column Then
                setControl(CType(ctrl, Column), str)
            ElseIf TypeOf ctrl Is Control Then
                setControl(CType(ctrl, Control), str)
            End If
        End If
    End Sub

    ''' <summary>
    ''' C1Ribbonオブジェクトフォーマット設定
    ''' </summary>
    Protected Sub initializeC1Ribbon(ByVal obj As C1.Win.C1Ribbon.C1Ribbon)
        ' Unlike the dispatcher, this also covers RibbonCheckBox items and does not depend on the
        ' ribbon's own Tag. Items are set before their group, and groups before their tab.
        Dim str As String

        Try
            For Each tab As RibbonTab In obj.Tabs
                For Each grp As RibbonGroup In tab.Groups
                    For Each itm In grp.Items
                        If TypeOf itm Is RibbonButton OrElse TypeOf itm Is RibbonCheckBox Then
                            str = getString(itm.Tag)
                            If Not String.IsNullOrEmpty(str) Then
                                itm.Text = str
                            End If
                        End If
                    Next

                    str = getString(CType(grp.Tag, String))
                    If Not String.IsNullOrEmpty(str) Then
                        grp.Text = str
                    End If
                Next

                str = getString(CType(tab.Tag, String))
                If Not String.IsNullOrEmpty(str) Then
                    tab.Text = str
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


    Private Sub setControl(ByVal ctrl As Form, ByVal text As String)
        ctrl.Text = text
    End Sub

    Private Sub setControl(ByVal ctrl As Label, ByVal text As String)
        ctrl.Text = text
    End Sub

    Private Sub setControl(ByVal ctrl As Button, ByVal text As String)
        ctrl.Text = text
    End Sub

    ''' <summary>
    ''' Every page receives the same text, the docking tab's own resource, not a text per page.
    ''' </summary>
    Private Sub setControl(ByVal ctrl As C1DockingTab, ByVal text As String)
        For Each tabPage As C1DockingTabPage In ctrl.TabPages
            tabPage.CaptionText = text
        Next
    End Sub

    ''' <summary>
    ''' The text argument is unused; only the application menu and tabs are visited, each through
    ''' its own Tag.
    ''' </summary>
    Private Sub setControl(ByVal ctrl As C1Ribbon, ByVal text As String)
        Dim applicationMenu As RibbonApplicationMenu

        applicationMenu = ctrl.ApplicationMenuHolder
        initializeControl(applicationMenu)

        For Each tab As RibbonTab In ctrl.Tabs
            initializeControl(tab)
        Next
    End Sub

    Private Sub setControl(ByVal ctrl As RibbonApplicationMenu, ByVal text As String)
        ctrl.Text = text

        ' Only RibbonButton entries in the left pane are localized; other item kinds keep their
        ' text.
        For Each item As RibbonItem In ctrl.LeftPaneItems
            If TypeOf item Is RibbonButton Then
                initializeControl(item)
            End If
        Next
    End Sub

    Private Sub setControl(ByVal ctrl As RibbonButton, ByVal text As String)
        ctrl.Text = text
    End Sub

    Private Sub setControl(ByVal ctrl As RibbonTab, ByVal text As String)
        ctrl.Text = text

        For Each grp As RibbonGroup In ctrl.Groups
            initializeControl(grp)
        Next
    End Sub
    ''' <summary>
    ''' The group's own caption is not set here, only its buttons; initializeC1Ribbon sets group
    ''' captions.
    ''' </summary>
    Private Sub setControl(ByVal ctrl As RibbonGroup, ByVal text As String)
        For Each item As RibbonItem In ctrl.Items
            If TypeOf item Is RibbonButton Then
                initializeControl(item)
            End If
        Next
    End Sub

    Private Sub setControl(ByVal ctrl As C1FlexGrid, ByVal text As String)
        For Each Col As Column In ctrl.Cols
            initializeControl(Col)
        Next
    End Sub

    Private Sub setControl(ByVal ctrl As Column, ByVal text As String)
        ' Columns keep their designer caption when the lookup failed, so a column tagged
        ' "colPrice" with no resource is left unchanged instead of showing "----".
        If text <> RESOURCE_VALUE_NONE Then
            ctrl.Caption = text
        End If
    End Sub

    ''' <summary>
    ''' Any other control, such as a TextBox, has its Text replaced outright.
    ''' </summary>
    Private Sub setControl(ByVal ctrl As Control, ByVal text As String)
        ctrl.Text = text
    End Sub

#End Region

End Class
