' A form with an OK button that closes it. Its Load handler is empty, so whatever the form
' displays comes from its designer part.
Option Strict Off
Option Explicit On

Imports FenlaNia.FenlaNiaWizard
Partial Friend Class ETShowInfo
	Inherits System.Windows.Forms.Form
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' PURPOSE: Display Windows and DBMS information
    ''' INPUT: None
    ''' RETURNS: None
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Sub ETOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ETOK.Click
		
		Me.Close()
		
	End Sub
	
	Private Sub ETShowInfo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
