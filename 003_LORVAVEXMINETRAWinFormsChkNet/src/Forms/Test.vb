' Loads the embedded product-update control's data when the form loads, and opens its update
' assistant when the button is clicked.
Namespace Forms

    Public Class Test

        Private Sub Test_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            UpdateProductsXtraUserControl1.LoadDataControl()
        End Sub

        Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles simpleButton.Click
            UpdateProductsXtraUserControl1.OpenAssistantUpdate()
        End Sub
    End Class
End Namespace
