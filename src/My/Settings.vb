Namespace My

    'このクラスでは設定クラスでの特定のイベントを処理することができます:
    ' SettingsLoaded イベントは、設定値が読み込まれた後に発生します。
    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Mono saves a setting that still holds its default as an empty value, so the next start
        ''' would read "" instead of the default. Setting each loaded value again marks it changed,
        ''' and Save then writes the value itself.
        ''' </summary>
        Private Sub MySettings_SettingsLoaded(ByVal sender As Object, ByVal e As System.Configuration.SettingsLoadedEventArgs) Handles Me.SettingsLoaded
            For Each p As System.Configuration.SettingsPropertyValue In Me.PropertyValues
                p.PropertyValue = p.PropertyValue
            Next
        End Sub
    End Class
End Namespace
