' Checks that BaseMainWindow localises C1 components. initializeC1Ribbon handles ribbon tabs,
' groups and buttons. initializeWindow handles docking tab page captions and grid column captions.
' The ribbon is never added to the window's Controls, so it is localised through its own separate
' call in Localise.
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon
Imports MultiLanguageUtility

<Collection("ResourceUtility")>
Public Class BaseMainWindowTests

    Private Class TaggedWindow
        Inherits BaseMainWindow

        Friend ReadOnly Ribbon As New C1Ribbon
        Friend ReadOnly Tab As New RibbonTab With {.Tag = "D0001F0052"}
        Friend ReadOnly Group As New RibbonGroup With {.Tag = "D0019F0053"}
        Friend ReadOnly Button As New RibbonButton With {.Tag = "D0019F0052"}
        Friend ReadOnly Docking As New C1DockingTab With {.Tag = "D0001F0234"}
        ''' <summary>
        ''' The page has no tag of its own. The test expects its caption, "Error List", to come from
        ''' the docking tab's tag.
        ''' </summary>
        Friend ReadOnly Page As New C1DockingTabPage
        Friend ReadOnly Grid As New C1FlexGrid With {.Tag = "D0065F0000"}

        Public Sub New()
            Group.Items.Add(Button)
            Tab.Groups.Add(Group)
            Ribbon.Tabs.Add(Tab)
            Docking.TabPages.Add(Page)
            Grid.Cols.Count = 2
            ' With no fixed columns, column 0 is a data column and its tag turns its caption into
            ' "OK". Column 1's unknown tag leaves its caption "keep", whereas an unknown tag on a
            ' control gives RESOURCE_VALUE_NONE.
            Grid.Cols.Fixed = 0
            Grid.Cols(0).Tag = "D0019F0052"
            Grid.Cols(1).Tag = "D9999F9999"
            Grid.Cols(1).Caption = "keep"
            Controls.AddRange(New Control() {Docking, Grid})
        End Sub

        Friend Sub Localise()
            initializeC1Ribbon(Ribbon)
            initializeWindow(Me)
        End Sub
    End Class

    <Fact>
    Public Sub LocalisesRibbonDockingTabAndGridCaptions()
        TestData.Utility().LoadLanguageResource(ResourceUtility.LanguageResources.English)
        Using w As New TaggedWindow
            w.Localise()
            Assert.Equal("Tools", w.Tab.Text)
            Assert.Equal("Cancel", w.Group.Text)
            Assert.Equal("OK", w.Button.Text)
            Assert.Equal("Error List", w.Page.CaptionText)
            Assert.Equal("OK", w.Grid.Cols(0).Caption)
            Assert.Equal("keep", w.Grid.Cols(1).Caption)
        End Using
    End Sub

End Class
