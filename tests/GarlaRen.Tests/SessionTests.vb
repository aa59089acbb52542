Imports TORTERIO

''' <summary>Session values from other senders drive the plug-in; the host replays the last session.</summary>
Public Class SessionTests

    ''' <summary>
    ''' Returns the tag of each condition in list order, in the form "Category;Property".
    ''' </summary>
    Private Shared Function Conditions(host As HostFixture) As String()
        Return host.Plugin.lstCond.Items.Cast(Of ListViewItem).Select(Function(i) CStr(i.Tag)).ToArray()
    End Function

    <Fact>
    Public Sub TheLastColouringComesBackAfterARestart()
        ' A fresh temp file per run keeps runs from sharing a session.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".session")
        Using host As New HostFixture(sessionFile:=file)
            host.Choose("Raum", "Nutzung")
            host.Plugin.spbAddCond.PerformClick()
            host.Plugin.chkShowEmpties.Checked = True
        End Using
        ' The second host reads only the file the first host used, so everything asserted here
        ' must have been written by the time the first host was disposed.
        Using host As New HostFixture(sessionFile:=file)
            Assert.Equal({"Raum;Nutzung"}, Conditions(host))
            Assert.True(host.Plugin.chkColorUp.Checked)
            Assert.True(host.Plugin.chkShowEmpties.Checked)
            ' The restored condition also refills the colour table, five rows here.
            Assert.Equal(5, host.ColorTable().Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ColourAndSumEntriesAreParsedAndUnknownOnesSkipped()
        Using host As New HostFixture()
            ' Entries are separated by "||". Empty entries and "RaumBeheizt" add nothing, and
            ' "Raum;Plaetze;x" still adds "Raum;Plaetze".
            SessionService.Set("Other", "PropertyColor_SetColorProperty", "Raum;Nutzung||||RaumBeheizt||Raum;Plaetze;x||")
            Assert.Equal({"Raum;Nutzung", "Raum;Plaetze"}, Conditions(host))
            ' The Themenfelder category is stored under a different tag, appended after the
            ' existing conditions.
            SessionService.Set("Other", "PropertyColor_SetColorProperty", "Themenfelder;FLAECHE")
            Assert.Equal("Thema RAUM_NTTO_FLAECHE;FLAECHE", Conditions(host).Last())
            ' Sum entries use the same mapping but fill lstSum.
            SessionService.Set("Other", "PropertyColor_SetSumProperty", "Themenfelder;FLAECHE")
            Assert.Equal("Thema RAUM_NTTO_FLAECHE;FLAECHE", host.Plugin.lstSum.Items(0).Tag)

            SessionService.Set("Other", "PropertyColor_ClearPropertyList", "")
            Assert.Empty(host.Plugin.lstCond.Items)
            Assert.Empty(host.Plugin.lstSum.Items)
        End Using
    End Sub

    <Fact>
    Public Sub OptionsAndLegendKeysApplyAndOwnEchoesAreSkipped()
        Using host = HostFixture.Coloured()
            ' Reads the private legend field again on each call, so every assert sees its current
            ' values.
            Dim legend = Function() HostFixture.Field(Of Legend)(host.Plugin, "m_Legend")
            ' A value sent under the plug-in's own name is skipped, so colouring stays on.
            SessionService.Set(PropertyColoring.ProvidedName, "PropertyColor_SetColoringOnOff", "False")
            Assert.True(host.Plugin.chkColorUp.Checked)
            SessionService.Set("Other", "PropertyColor_SetColoringOnOff", "False")
            Assert.False(host.Plugin.chkColorUp.Checked)
            SessionService.Set("Other", "PropertyColor_SetShowOptionalFields", "True")
            Assert.True(host.Plugin.colPropLike.Visible)

            SessionService.Set("Other", "PropertyColor_Legend_Width", "33")
            Assert.Equal(33, legend().Width)
            ' The unparsable scale leaves it at 1.0 without blocking the position sent next.
            SessionService.Set("Other", "PropertyColor_Legend_Scale", "groß")
            SessionService.Set("Other", "PropertyColor_Legend_Position", "4")
            Assert.Equal(1.0!, legend().Scale)
            Assert.Equal(4, legend().Position)
            ' An unparsable width does not keep the previous 33; it becomes 20.
            SessionService.Set("Other", "PropertyColor_Legend_Width", "breit")
            Assert.Equal(20, legend().Width)
            SessionService.Set("Other", "PropertyColor_Legend_Height", "30")
            ' SetDefault overrides the height of 30 and the position of 4 sent before it, giving
            ' 10 and 1.
            SessionService.Set("Other", "PropertyColor_Legend_SetDefault", "")
            Assert.Equal(10, legend().Height)
            Assert.Equal(1, legend().Position)
        End Using
    End Sub
End Class
