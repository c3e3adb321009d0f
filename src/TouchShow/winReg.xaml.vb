' Shows the registration dialog: on load it computes the machine code into Cup, displays it with
' the stored RegNo, and sets the window up as registered or unregistered. The confirm button
' accepts a 16-character code, checks it against Cup with CodeFits, and on a match saves it under
' "regcode" and marks the window registered. CodeFits hashes the machine code plus a fixed suffix
' through Get_MD5 and compares that hash with the uppercased code. RegStateOk carries the
' registered state from loading to the button clicks, and both buttons hide the window rather than
' close it.
Imports System.Windows.Threading
Imports System.Windows
Imports System.Windows.Media


Namespace TouchShow
''' <summary>
''' winReg窗体的设计
''' </summary>
Public Class WinReg
    ''' <summary>
    ''' Becomes True when a stored code exists at load or after a successful check, and from then on
    ''' the confirm button only hides the window.
    ''' </summary>
    Private RegStateOk As Boolean = False
    Private Sub WinReg_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized

    End Sub
    ''' <summary>
    ''' 窗体加载
    ''' </summary>
    Private Sub WinReg_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Me.Title = "欢迎注册 (Ver:" & My.Application.Info.Version.ToString & ")"
        Cup = c啊u啊p啊()
        txtMcode.Text = Cup
        txtRegNo.Text = RegNo
        ' An empty RegNo means unregistered, so the field stays editable and the exit button is
        ' shown; otherwise the field is locked and greyed.
        If RegNo = "" Then
            LabRegTip.Text = "未注册"
            LabRegTip.Foreground = Brushes.Red
            ButExit.Visibility = Windows.Visibility.Visible
            txtRegNo.IsReadOnly = False
        Else
            LabRegTip.Text = "已经注册"
            LabRegTip.Foreground = Brushes.Green
            RegStateOk = True
            txtRegNo.IsReadOnly = True
            txtRegNo.Background = New SolidColorBrush(Color.FromArgb(&HFF, &HF0, &HF0, &HF0))
            ButExit.Visibility = Windows.Visibility.Collapsed
            Me.Title = Me.Title & " (已经注册)"
        End If
        LabMcode.Content = "机器码"
        LabRegNo.Content = "注册码"
        ButReg.Content = "确定"
        ' The exit button's existing caption picks the styling: "取消" enlarges and centres the red
        ' tip, "退出" is left as is, and any other caption is replaced.
        If ButExit.Content.ToString = "取消" Then
            LabRegTip.Foreground = Brushes.Red
            LabRegTip.Visibility = Visibility.Visible
            LabRegTip.HorizontalAlignment = Windows.HorizontalAlignment.Center
            LabRegTip.FontSize = 18
        ElseIf ButExit.Content.ToString = "退出" Then
        Else
            ButExit.Content = "继续试用"
        End If

        Me.Background = Me.Resources("LineGBG")
    End Sub
    ''' <summary>
    ''' 确定按钮
    ''' </summary>
    Private Sub ButReg_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ButReg.Click
        If RegStateOk = True Then
            Me.Hide()
            Exit Sub
        End If
        ' Input is rejected before hashing unless the trimmed text is exactly 16 characters.
        If txtRegNo.Text.Trim.Length <> 16 Then
            MessageBox.Show("请输入正确的注册码!", "提示", MessageBoxButton.OK, MessageBoxImage.Warning)
            txtRegNo.Focus()
            Exit Sub
        End If
        Dim str1 = txtRegNo.Text.ToString.ToUpper
        ' A match updates RegNo and persists it so later loads start registered, while a mismatch
        ' clears RegNo.
        If CodeFits(Cup, str1) Then
            RegNo = str1
            SaveSettingsA("regcode", RegNo)
            MessageBox.Show("注册成功!", "提示")
            LabRegTip.Text = "已经注册"
            LabRegTip.Foreground = Brushes.Green
            LabRegTip.Visibility = Visibility.Visible
            RegStateOk = True
            Me.Hide()
        Else
            RegNo = ""
            LabRegTip.Text = "注册码不正确"
            LabRegTip.Visibility = Visibility.Visible
            LabRegTip.Foreground = Brushes.Red
            RegStateOk = False
        End If
    End Sub


    ''' <summary>
    ''' The registration check: whether code is the registration code of the machine code Cup.
    ''' </summary>
    Friend Shared Function CodeFits(ByVal Cup As String, ByVal code As String) As Boolean
        Dim str1 = "礷" & Cup & "囈嘩"
        Dim ccStr As String
        Try

            ' Each Replace feeds the next, so every occurrence of the three marker characters is
            ' removed before the suffix is appended and the result is hashed.
            str1 = "嘩嘩嘩礷" & Cup & "嘩囈"
            ccStr = Get_MD5(str1.Replace("嘩", "囈").Replace("囈", "礷").Replace("礷", "") & "*_fst")
            str1 = code.ToUpper
        Catch ex As Exception
            str1 = ""
            ccStr = "1"

        End Try

        Return str1 = ccStr
    End Function

    Private Sub ButExit_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ButExit.Click

        ' Hiding keeps the window instance, so it can be shown again with its state intact.
        Me.Hide()

    End Sub
End Class
End Namespace
