' Fills the about form's labels on load with the product name, version and release date from
' ProductConstants, plus a licence status chosen by ProductConstants.IsUnlocked.
Imports WelmeRio
Namespace Global.App
Friend Class AboutBox
	Inherits System.Windows.Forms.Form
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Integer

    'Version and release date of this build; the licence state is the program's own (unregistered)
    Private Sub AboutBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        labCompany.Text = ProductConstants.ProductName
        labVersion.Text = "Version " & ProductConstants.ProductVersion
        labBuilt.Text = "Released " & ProductConstants.ReleaseDate
        ' When unlocked, labRegister and labPurchase are never assigned, so they keep whatever
        ' text they already held.
        If ProductConstants.IsUnlocked Then
            labLicensed.Text = "Registered"
        Else
            labLicensed.Text = "Unregistered"
            labRegister.Text = "This copy is not registered."
            labPurchase.Text = ProductConstants.NotLicensedMessage
        End If
        labSupport.Text = "support@vendor.example"
    End Sub

End Class
End Namespace
