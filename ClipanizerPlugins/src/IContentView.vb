' Describes a viewer that hands out a display control and names the format it shows.
Imports System.Windows.Forms

Public Interface IContentView

    Function GetViewControl() As Control
    ReadOnly Property FormatName As String

End Interface
