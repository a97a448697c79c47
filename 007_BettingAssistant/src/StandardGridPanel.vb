''' <summary>
''' Prices grid of a tab page with its header, stacked in GridPanel. h is the height the panel
''' asks for; GridPanel sets each panel's Height from it.
''' </summary>
Public Class StandardGridPanel
    Inherits Panel

    Public grid As StandardGrid
    Public h As Integer
End Class

''' <summary>
''' Grid of the prices interface of a tab page; its cells (standardGrid.vb, StandardGrid.2.vb,
''' StandardGrid.3.vb, StandardGridVisualBasic.vb) read the tab page through tb.
''' </summary>
Public Class StandardGrid
    Inherits DataGridView

    Public tb As betfairTabPage
End Class
