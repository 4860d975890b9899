''' <summary>
''' About dialog that, when loaded, copies the main form's TopMost setting, then fills its caption
''' and labels from the assembly's application info; the OK button closes it.
''' </summary>
Public NotInheritable Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 把显示置于主窗体同等的上面
        Me.TopMost = frmMain.TopMost
        ' 将窗体的标题设置为产品的标题
        Dim strProgramName As String
        ' If the assembly title is empty, the caption falls back to the assembly name with any
        ' extension removed.
        If My.Application.Info.Title <> "" Then
            strProgramName = My.Application.Info.Title
        Else
            strProgramName = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("关于 {0}", strProgramName)
        ' 初始化信息
        Me.LabelProductName.Text = My.Application.Info.ProductName
        ' The full version is shown, so assembly version 1.2 appears as 1.2.0.0.
        Me.LabelVersion.Text = System.String.Format("版本 {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        Me.TextBoxDescription.Text = "程序设计：张三" & vbCrLf & vbCrLf & "E-mail: designer@mail.example" & vbCrLf & vbCrLf & "软件著作权号: 2000SR000000"
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
