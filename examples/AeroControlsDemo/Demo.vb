Imports AeroControls

''' <summary>
''' One form that shows AeroControls' public controls working together.
''' </summary>
Module Demo

    Sub Main()
        Dim form As New Form With {.Text = "AeroControls", .ClientSize = New Size(480, 440), .BackColor = Color.White}

        Dim tools As New ToolStripEx With {.ClickThrough = True}
        tools.Items.Add("New clip")
        tools.Items.Add("Delete")
        Dim header As New HeaderPanel With {.Caption = "Library", .Description = "Open a library to see your clips by type and date."}
        Dim caption As New CaptionLabel With {.Text = "Clips", .Location = New Point(12, 92), .AutoSize = True}
        Dim separator As New SeperatorLabel With {.Text = "Folders", .Location = New Point(12, 124), .Size = New Size(456, 20)}
        Dim tree As New AeroTreeView With {.Location = New Point(12, 150), .Size = New Size(220, 110)}
        Dim link As New AeroLinkLabel With {.Text = "Open the clip folder", .IsLink = True, .AutoSize = True, _
                                            .Command = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), .Location = New Point(250, 150)}

        Dim details As New ExpanderPanel With {.Label = "View details"}
        details.Controls.Add(New Label With {.Text = "3 clips, 2 folders", .Location = New Point(14, 50), .AutoSize = True})
        Dim info As New InfoPanel With {.Height = 30}
        info.Controls.Add(New Label With {.Text = "The clip folder is up to date.", .Location = New Point(12, 8), .AutoSize = True, .BackColor = Color.Transparent})
        Dim bottom As New BottomPanel
        bottom.Controls.Add(New ShieldButton With {.Text = "Update", .Location = New Point(380, 8), .Size = New Size(88, 24)})

        ' Docked controls added last are docked first: the tool strip above the header, the
        ' bottom panel below the info panel and the details.
        form.Controls.AddRange({tree, link, separator, caption, details, info, bottom, header, tools})
        Utils.NormalizeFont(form)
        ' Nodes added after the font is set are measured with it.
        tree.Nodes.Add("Clips").Nodes.AddRange({New TreeNode("Text"), New TreeNode("Images"), New TreeNode("Office")})
        tree.ExpandAll()
        Application.Run(form)
    End Sub

End Module
