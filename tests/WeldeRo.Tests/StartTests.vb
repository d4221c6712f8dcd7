''' <summary>
''' Opens the main window on a fresh machine and checks its starting state: the title, five project
''' rows, five enabled version path boxes, a disabled button for adding rows, a licence line
''' beginning with "Trial", and the theme's back colour. It then switches views with Ctrl+2 and
''' Ctrl+Tab through the form's own KeyDown handling and checks which controls show. Last, it
''' shrinks the window below its minimum size; MinimumSize has to be cleared first, or the 700 pixel
''' height would not hold. Scrolled down 100 pixels and then shrunk by 10 more, the page must keep
''' its scroll position and a 6 pixel gap under the project list.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowStartsThemedWithTheTrialLimits()
        RunSta(Sub()
                   Using form = OpenMainForm()
                       Assert.StartsWith("Startup Suite", form.Text)
                       Assert.Equal(5, form.ProjectRows.Count)
                       Assert.Equal(5, form.EplanRows.Where(Function(row) row.VersionText.Enabled).Count())
                       Assert.NotNull(FindByText(Of Button)(form, "Check for updates..."))
                       ' The trial's 5 rows are all there is: no rows can be added past the limit.
                       Assert.False(FindByText(Of Button)(form, "Add project rows...").Enabled)
                       Dim licenseLine = FindByText(Of Label)(form, LicenseService.GetLicense(False).Describe())
                       Assert.NotNull(licenseLine)
                       Assert.StartsWith("Trial", licenseLine.Text)
                       Assert.Equal(ZenvinorUiTheme.WindowBackColor, form.BackColor)
                       PressKey(form, Keys.Control Or Keys.D2)
                       Assert.Equal({False, True}, {form.CBX_VERSION1.Visible, form.BTN_SearchEplanVersions.Visible})
                       PressKey(form, Keys.Control Or Keys.Tab)
                       Assert.Equal({True, False}, {form.CBX_VERSION1.Visible, form.BTN_SearchEplanVersions.Visible})
                       ' Below its minimum height the start page scrolls; scrolled down, a resize
                       ' keeps the bottom box below the project list.
                       form.MinimumSize = Drawing.Size.Empty
                       form.Height = 700
                       Dim startPage = DirectCast(form.GBX_Projects.Parent, ScrollableControl)
                       startPage.AutoScrollPosition = New Drawing.Point(0, 100)
                       form.Height -= 10
                       Pump()
                       Assert.NotEqual(0, startPage.AutoScrollPosition.Y)
                       Assert.Equal(6, form.GBX_UseLastOpenedProjects.Top - form.GBX_Projects.Bottom)
                   End Using
               End Sub)
    End Sub

End Class
