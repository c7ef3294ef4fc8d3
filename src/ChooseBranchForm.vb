''' <summary>
''' Lets the user pick which branch's SDO listing to load. SDOListingForm fills cbBranches, sets
''' SelectedIndex and reads SelectedItem after an OK; the buttons' DialogResult values (set in the
''' designer) end the dialog.
''' </summary>
Public Class ChooseBranchForm

End Class
