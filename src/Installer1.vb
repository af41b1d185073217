' Installer custom actions that carry the user's log-on start setting into a new install, create
' shortcuts on commit and remove them on rollback or uninstall. Install reads a saved XML
' configuration and, when its ABoot flag is set, writes the current user's Run registry value
' pointing at the path passed in the aps parameter. Commit creates desktop and Start menu
' shortcuts to the eps target when the dtp and stp parameters are 1. Rollback and Uninstall delete
' both shortcuts and the Run value.
Option Compare Text
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.IO
Imports Microsoft.Win32
Imports System.Xml.Serialization

<RunInstaller(True)> Public Class Installer1

    Sub New()
        MyBase.New()
        'この呼び出しは、コンポーネント デザイナで必要です。
        InitializeComponent()
    End Sub

    Public Overrides Sub Install(stateSaver As IDictionary)
        MyBase.Install(stateSaver)

        ' Any failure while reading the configuration or writing the registry is ignored, so the
        ' install itself is not aborted.
        Try
            ' A saved configuration is read only if it is present, so an earlier log-on start
            ' choice carries over when the program is reinstalled.
            Dim cpa As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "evlaren\BackTrunk_App.xml")
            If File.Exists(cpa) Then
                Dim x As New XmlSerializer(GetType(AppCnf))
                Using fs As New FileStream(cpa, FileMode.Open)
                    Dim i As AppCnf = CType(x.Deserialize(fs), AppCnf) '逆シリアル化する
                    'ログオン時起動の設定をしている場合はそのまま保存する(むしろ人に優しくない
                    If i.ABoot Then
                        Using Rkx As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
                            Dim k As String = "BackTrunk"
                            ' The path is wrapped in quotes so that a path containing spaces runs
                            ' as a single command.
                            Dim l As String = """" & Context.Parameters("aps") & """"
                            If Rkx.GetValue(k) Is Nothing OrElse Rkx.GetValue(k) IsNot l Then
                                Rkx.SetValue(k, l)
                            End If
                        End Using
                    End If
                End Using
            End If
        Catch ex As Exception
            'この状況では保存し切ったほうがいい
        End Try
    End Sub

    Public Overrides Sub Commit(ByVal savedState As IDictionary)
        MyBase.Commit(savedState)
        'ショートカット
        Dim itor As String = Context.Parameters("eps")

        'デスクトップ
        Dim dsp As String = Path.Combine(Context.Parameters("ddir"), "BackTrunk.lnk")
        'スタートメニュー
        Dim stp As String = Path.Combine(Context.Parameters("sdir"), "BackTrunkでバックアップ.lnk")

        ' A shortcut is created only when its parameter is exactly 1 and the file does not exist
        ' yet, so an existing shortcut is never overwritten.
        If Context.Parameters("dtp") = "1" AndAlso File.Exists(dsp) = False Then
            'デスクトップのショートカット作成
            Using shL As New shMake
                shL.Save(dsp, itor)
            End Using
        End If

        If Context.Parameters("stp") = "1" AndAlso File.Exists(stp) = False Then
            'スタートメニューにショートカットの作成
            Using shL As New shMake
                shL.Save(stp, itor)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Removes what Install and Commit may have added, so a failed install leaves no shortcuts or
    ''' Run value.
    ''' </summary>
    Public Overrides Sub Rollback(ByVal savedState As IDictionary)
        MyBase.Rollback(savedState)


        '*.lnkのリンクを削除
        Dim dps As String = Path.Combine(Context.Parameters("ddir"), "BackTrunk.lnk")
        Dim stp As String = Path.Combine(Context.Parameters("sdir"), "BackTrunkでバックアップ.lnk")
        If File.Exists(dps) = True Then
            File.Delete(dps)
        End If
        If File.Exists(stp) = True Then
            File.Delete(stp)
        End If

        'レジストリをチェックする
        Using Rkx As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
            If Rkx.GetValue("BackTrunk") Is Nothing = False Then
                Rkx.DeleteValue("BackTrunk", False)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Performs the same cleanup as Rollback; DeleteValue is told not to throw if the value is
    ''' already gone.
    ''' </summary>
    Public Overrides Sub Uninstall(ByVal savedState As IDictionary)
        MyBase.Uninstall(savedState)

        '*.lnkのリンクを削除
        Dim dps As String = Path.Combine(Context.Parameters("ddir"), "BackTrunk.lnk")
        Dim stp As String = Path.Combine(Context.Parameters("sdir"), "BackTrunkでバックアップ.lnk")
        If File.Exists(dps) = True Then
            File.Delete(dps)
        End If
        If File.Exists(stp) = True Then
            File.Delete(stp)
        End If

        'レジストリをチェックする
        Using Rkx As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
            If Rkx.GetValue("BackTrunk") Is Nothing = False Then
                Rkx.DeleteValue("BackTrunk", False)
            End If
        End Using
    End Sub

End Class
