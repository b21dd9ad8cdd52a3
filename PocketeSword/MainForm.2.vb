#Region "Imports"

Imports System.Drawing.Text
Imports System.ComponentModel

Imports Lantaro.Windows.Forms

#End Region ' Imports

Partial Public Class MainForm
    Inherits Form

#Region "Fields"

    'This is for the commentary tab

    'This is for the dictionaries tab

    'This is for the editor tab

    'The main bible menu toolbar

    'This is the main bible menu object

#End Region ' Fields

End Class
