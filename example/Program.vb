Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry

''' <summary>Plays the host: a document with streets and a page index, the property sheet for the
''' index element, then the index drawn and its rows printed.</summary>
Module Program

    ''' <summary>
    ''' A minimal site for the page. Its PageChanged ignores every call, so this host keeps no
    ''' record of unsaved edits.
    ''' </summary>
    Private Class PageSite
        Implements IComPropertyPageSite
        Public Sub PageChanged() Implements IComPropertyPageSite.PageChanged
        End Sub
    End Class

    Sub Main()
        Dim doc = StartDocument()
        Dim map As IMap = doc.Maps.Item(0)
        Dim streets As New Dictionary(Of String, IGeometry) From {
            {"Main St", Line(50, 700, 1150, 700)}, {"Oak Ave", Line(300, 100, 300, 750)},
            {"Street 10", Line(900, 50, 1000, 350)}, {"Street 2", Line(100, 200, 350, 200)}}
        AddLayer(map, "Streets", streets)
        ' Each column is a name and an expression. AddPageIndex turns on break headings only for
        ' the column named Listing.
        Dim element = AddPageIndex(doc, Box(0.5, 0.5, 8, 4.5), "Streets", 0, {"Listing", "[NAME]"}, {"Grid", "$$ROW-$$COLUMN"})

        ' The property sheet, as the host shows it for the selected element.
        Dim objects As ISet = New [Set]
        objects.Add(element)
        Dim page As New LorvoNia.PageIndexPropertyPage
        ' The page is set up only when it accepts the selection, in this order: objects, site,
        ' activate, then show.
        If page.Applies(objects) Then
            page.SetObjects(objects)
            page.PageSite = New PageSite
            page.Activate()
            ' The extra 40 pixels of height leave room for the button row docked at the bottom.
            Using sheet As New Form With {.Text = "Properties", .ClientSize = New Size(page.Width, page.Height + 40)}
                Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
                ' With right-to-left flow the first control added sits rightmost, so Cancel ends
                ' up to the right of OK.
                buttons.Controls.AddRange({cancel, ok})
                sheet.Controls.Add(page)
                sheet.Controls.Add(buttons)
                page.Dock = DockStyle.Top
                sheet.AcceptButton = ok
                sheet.CancelButton = cancel
                page.Show()
                ' Closing the dialog any way other than OK counts as Cancel, so the page's edits
                ' are applied only on OK.
                If sheet.ShowDialog() = DialogResult.OK Then page.Apply() Else page.Cancel()
                page.Deactivate()
            End Using
        End If

        Dim manager As New LorvoNia.LorvoNiaManager
        manager.SetIndexElement(element)
        manager.RefreshIndex()
        ' Each printed line is one row, title or break group left in the element after the
        ' refresh.
        For Each row In DrawnRows(element)
            Console.WriteLine(row)
        Next
    End Sub

End Module
