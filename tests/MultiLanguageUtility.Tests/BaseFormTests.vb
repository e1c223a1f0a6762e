' Checks that BaseForm.initializeWindow replaces the texts of tagged controls, tool strip items
' and the form itself with English texts from the loaded workbook. The nested form builds a small
' fixed tree: a panel holding tagged, unknown-tagged and untagged controls, and a tool strip with
' a button and a drop-down. Localise exposes initializeWindow to the tests. Each test loads
' English first, because the ResourceUtility instance is shared across the collection.
Imports MultiLanguageUtility

''' <summary>
''' The "ResourceUtility" xUnit collection keeps these tests from running in parallel with other
''' tests that switch the shared instance's language.
''' </summary>
<Collection("ResourceUtility")>
Public Class BaseFormTests

    Private Class TaggedForm
        Inherits BaseForm

        Friend ReadOnly Ok As New Button With {.Tag = "D0019F0052", .Text = "x"}
        Friend ReadOnly Unknown As New Label With {.Tag = "D9999F9999", .Text = "x"}
        Friend ReadOnly Plain As New Label With {.Text = "plain"}
        ''' <summary>
        ''' A NumericUpDown is tagged but the test expects its Value to stay 5.
        ''' </summary>
        Friend ReadOnly Number As New NumericUpDown With {.Tag = "D0019F0053", .Value = 5}
        Friend ReadOnly Strip As New ToolStrip
        Friend ReadOnly StripButton As New ToolStripButton With {.Tag = "D0019F0053", .Text = "x"}
        Friend ReadOnly DropDown As New ToolStripDropDownButton With {.Tag = "D0019F0053", .Text = "x"}
        Friend ReadOnly UntaggedItem As New ToolStripMenuItem With {.Text = "untagged"}

        Public Sub New()
            Tag = "D0065F0000"
            Dim panel As New Panel
            ' These controls sit inside a panel rather than directly on the form, so Ok only
            ' becomes "OK" if initializeWindow reaches nested child controls.
            panel.Controls.AddRange(New Control() {Ok, Unknown, Plain, Number})
            Strip.Items.Add(StripButton)
            ' An untagged item sits under a tagged drop-down, so the test can check that the
            ' parent's tag does not carry down to its children.
            DropDown.DropDownItems.Add(UntaggedItem)
            Strip.Items.Add(DropDown)
            Controls.AddRange(New Control() {panel, Strip})
        End Sub

        Friend Sub Localise()
            initializeWindow(Me)
        End Sub
    End Class

    <Fact>
    Public Sub InitializeWindowShowsShippedTexts()
        TestData.Utility().LoadLanguageResource(ResourceUtility.LanguageResources.English)
        Using f As New TaggedForm
            f.Localise()
            Assert.Equal("Copy Floor", f.Text)
            Assert.Equal("OK", f.Ok.Text)
            Assert.Equal("Cancel", f.StripButton.Text)
            ' An unknown tag sets the text to BaseForm.RESOURCE_VALUE_NONE, while an untagged
            ' control keeps its own text.
            Assert.Equal(BaseForm.RESOURCE_VALUE_NONE, f.Unknown.Text)
            Assert.Equal("plain", f.Plain.Text)
            Assert.Equal(5D, f.Number.Value)
        End Using
    End Sub

    <Fact>
    Public Sub UntaggedMenuItemOfATaggedDropDownKeepsItsText()
        TestData.Utility().LoadLanguageResource(ResourceUtility.LanguageResources.English)
        Using f As New TaggedForm
            f.Localise()
            Assert.Equal("Cancel", f.DropDown.Text)
            Assert.Equal("untagged", f.UntaggedItem.Text)
        End Using
    End Sub

End Class
