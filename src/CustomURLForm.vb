''' <summary>
''' Asks for the URL of an SDO listing. SDOListingForm reads tbURL.Text after an OK; the buttons'
''' DialogResult values (set in the designer) end the dialog.
''' </summary>
Public Class CustomURLForm

End Class
