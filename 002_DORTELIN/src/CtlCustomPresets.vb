' Builds a grid of picture buttons, one per entry in the global preset store G_Presets, and keeps
' each button's preset info in its Tag. The Selected* properties, SavePresets and SetLang all read
' and write presets through those Tags. Buttons sit in m_Presets keyed by position, and the key
' always equals the button's Index: InitCustomPresets builds keys 0 to n-1, AddPreset appends the
' next key and RemovePreset shifts later keys down by one. Checking a button goes through
' m_Presets_CheckedEvent, which unchecks the others, updates SelectedIndex and raises
' PresetSelectedEvent. Edits reach the store only when SavePresets writes every button's preset
' back and saves.
Imports System.IO
Imports System.Drawing
Imports System.Math
Imports SysAppCtl
Imports SysUtility

Public Class CtlCustomPresets

#Region "イベント"

#Region "プリセットを選択する"
    ''' <summary>
    ''' Raised after a check change with the Tag of the button whose state changed and its new
    ''' state; False means the selection was cleared.
    ''' </summary>
    Public Event PresetSelectedEvent(ByVal preset As ClsDBPresets.DBPresetInfo, ByVal [checked] As Boolean)
#End Region

#Region "プリセットをクリックする"
    ''' <summary>
    ''' Raised for every Click on a preset button, whatever its checked state, carrying that
    ''' button's preset.
    ''' </summary>
    Public Event PresetClickEvent(ByVal preset As ClsDBPresets.DBPresetInfo)
#End Region

#End Region

#Region "プロパティ"
#Region "表示モード"
    '   ARS:手昇降ユーザーモード・調整モードは両方非表示
    '   昇降調整モード:手昇降・プリセット両方のユーザーモードが可能
    '   通常モード:手昇降ユーザーモード
    '   2016/07/14 追加
    Public Enum DisplayModeEnum
        ''' <summary>
        ''' Buttons created in this mode hide their caption and have CheckMode off.
        ''' </summary>
        UserMode
        ''' <summary>
        ''' Buttons created in this mode show their caption (the preset description) and have
        ''' CheckMode on.
        ''' </summary>
        ConfigMode
    End Enum
    ''' <summary>
    ''' Read only when buttons are created, so changing it afterwards does not restyle existing
    ''' buttons.
    ''' </summary>
    Private m_DisplayMode As DisplayModeEnum
#End Region

#Region "プリセットコレクション"
    '   カスタムプリセット
    Private m_Presets As Dictionary(Of Integer, CtlPicButton)
#End Region

#Region "プリセットイメージコレクション"
    '   カスタムプリセットのイメージコレクション(初期値)
    Private m_PresetImages As Dictionary(Of Integer, Image)
#End Region

#Region "選択インデックス"
    ''' <summary>
    ''' May hold a value outside the button range; the SelectedIndex getter reports any such value
    ''' as -1.
    ''' </summary>
    Private m_SelectedIndex As Integer
#End Region

#Region "選択中のプリセットの説明文"
    ''' <summary>
    ''' Returns an empty string when nothing is selected or reading the Tag throws; setting it with
    ''' no selection does nothing.
    ''' </summary>
    Public Property SelectedPresetToolTip As String
        Get
            Dim res As String
            Try
                If Me.SelectedIndex >= 0 Then
                    Dim pb = Me.m_Presets(Me.SelectedIndex)
                    Dim preset = CType(CType(pb, Windows.Forms.Control).Tag, ClsDBPresets.DBPresetInfo)
                    res = preset.PresetTooltip
                Else
                    res = ""
                End If
            Catch ex As Exception
                res = ""
            End Try
            Return res
        End Get
        Set(value As String)
            Try
                If Me.SelectedIndex >= 0 Then
                    Dim pb = Me.m_Presets(Me.SelectedIndex)
                    Dim preset = CType(CType(pb, Windows.Forms.Control).Tag, ClsDBPresets.DBPresetInfo)
                    pb.Caption = value
                    '   ツールチップは言語データから取得する
                    '   2016/07/21 追加
                    Try
                        ' The description becomes the caption, but the tooltip prefers the
                        ' language text keyed by PresetValue and uses the new description only
                        ' when that lookup throws.
                        pb.ToolTip = G_LangWK.GetUnit("commons").GetUnit("preset").GetUnit(preset.PresetValue).GetText
                    Catch ex As Exception
                        pb.ToolTip = value
                    End Try
                    '   2016/07/21 追加中   プリセットの説明を更新するときはツールチップのテキストも更新する
                    preset.PresetTooltip = value
                    ' The edited info goes back into Tag, which is where SavePresets reads it
                    ' from.
                    CType(pb, Windows.Forms.Control).Tag = preset
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property
#End Region

#Region "選択中のプリセット値"
    '   2016/07/21 追加
    Public Property SelectedPresetValue As Integer
        Get
            ' Returns -1 when nothing is selected or reading the Tag fails.
            Dim res As Integer
            Try
                If Me.SelectedIndex >= 0 Then
                    Dim pb = Me.m_Presets(Me.SelectedIndex)
                    Dim preset = CType(CType(pb, Windows.Forms.Control).Tag, ClsDBPresets.DBPresetInfo)
                    res = preset.PresetValue
                Else
                    res = -1
                End If
            Catch ex As Exception
                res = -1
            End Try
            Return res
        End Get
        Set(value As Integer)
            Try
                If Me.SelectedIndex >= 0 Then
                    Dim pb = Me.m_Presets(Me.SelectedIndex)
                    Dim preset = CType(CType(pb, Windows.Forms.Control).Tag, ClsDBPresets.DBPresetInfo)
                    preset.PresetValue = value
                    '   ツールチップは言語データから取得する
                    '   2016/07/21 追加
                    Try
                        ' A new value changes which language entry supplies the tooltip, so the
                        ' tooltip is refreshed here; if that entry is missing the stored
                        ' description is used.
                        pb.ToolTip = G_LangWK.GetUnit("commons").GetUnit("preset").GetUnit(preset.PresetValue).GetText
                    Catch ex As Exception
                        pb.ToolTip = preset.PresetTooltip
                    End Try
                    CType(pb, Windows.Forms.Control).Tag = preset
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property
#End Region

#Region "選択中のプリセットに使用されているイメージ"
    '   プリセットのイメージのファイル名を指定
    Public Property SelectedPresetImage As String
        Get
            Dim res As String
            Try
                If Me.SelectedIndex >= 0 Then
                    Dim btn = CType(Me.m_Presets(Me.SelectedIndex), Windows.Forms.Control)
                    Dim preset = CType(btn.Tag, ClsDBPresets.DBPresetInfo)
                    ' Rebuilds the icon file name from the stored image number, e.g. PresetImage 3
                    ' gives preset_3.png.
                    res = "preset_" & preset.PresetImage & ".png"
                Else
                    res = ""
                End If
            Catch ex As Exception
                res = ""
            End Try
            Return res
        End Get
        Set(value As String)
            Try
                If Me.SelectedIndex >= 0 Then
                    ' The value is a file name inside data\icons under the startup folder; a
                    ' missing file shows the base image instead.
                    Dim pathDir As String = System.Windows.Forms.Application.StartupPath & "\data\icons"
                    Dim pb = Me.m_Presets(Me.SelectedIndex)
                    Dim preset = CType(CType(pb, Windows.Forms.Control).Tag, ClsDBPresets.DBPresetInfo)
                    Dim path = pathDir & "\" & value
                    If ExistsFile(path) Then
                        '   ファイルが存在
                        pb.Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(path)))
                    Else
                        '   ファイルが存在しない
                        pb.Image = Me.PicBaseImage.Image
                    End If
                    ' Stores only the part between prefix and extension, ignoring case:
                    ' preset_12.png becomes PRESET_12.PNG and then 12, so the getter rebuilds
                    ' preset_12.png.
                    preset.PresetImage = Replace(Replace(UCase(value), "PRESET_", ""), ".PNG", "")
                    CType(pb, Windows.Forms.Control).Tag = preset
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property
#End Region

#Region "選択インデックス"
    Public Property SelectedIndex As Integer
        Get
            ' Valid only when buttons exist and the stored index lies in 0 to Count-1; e.g. index
            ' 4 with four buttons reads as -1.
            If Me.m_SelectedIndex >= 0 AndAlso Me.m_Presets IsNot Nothing AndAlso Me.m_SelectedIndex <= Me.m_Presets.Count - 1 Then
                Return Me.m_SelectedIndex
            Else
                Return -1
            End If
        End Get
        Set(value As Integer)
            ' The raw value is kept even when out of range; only an in-range value checks the
            ' matching button, and this setter does not uncheck the others itself.
            Me.m_SelectedIndex = value
            ' The -1 passed by Init stops at the first test, so m_Presets may still be Nothing at
            ' that point.
            If Me.m_SelectedIndex >= 0 AndAlso Me.m_SelectedIndex <= Me.m_Presets.Count - 1 Then
                Me.m_Presets(Me.m_SelectedIndex).Checked = True
            End If
        End Set
    End Property
#End Region

#Region "表示モード"
    '   2016/07/14
    Public Property DisplayMode As DisplayModeEnum
        Get
            Return Me.m_DisplayMode
        End Get
        Set(value As DisplayModeEnum)
            Me.m_DisplayMode = value
        End Set
    End Property
#End Region

#Region "プリセットイメージコレクション"
    ''' <summary>
    ''' Images of PicImg0 to PicImg15 cached by Init, keyed by their number; a missing key means
    ''' that control was absent.
    ''' </summary>
    Public ReadOnly Property PresetImages As Dictionary(Of Integer, Image)
        Get
            Return Me.m_PresetImages
        End Get
    End Property
#End Region

#End Region

#Region "初期化"
    '   プリセットデータ読み込み前に呼ぶこと
    Public Sub Init()
        '   選択クリア
        Me.SelectedIndex = -1
        '   プリセットイメージコレクション初期化
        Me.m_PresetImages = New Dictionary(Of Integer, Image)()
        '   プリセットイメージを保存
        For i As Integer = 0 To 15
            ' Images are captured here before InitCustomPresets clears this control's children
            ' below.
            If Me.PlImgs.Controls.ContainsKey("PicImg" & i) Then
                If Me.m_PresetImages.ContainsKey(i) Then Continue For
                Me.m_PresetImages.Add(i, TryCast(Me.PlImgs.Controls("PicImg" & i), PictureBox).Image)
            End If
        Next
        '   プリセットデータを読み込んでいる場合にはプリセットを初期化する
        If G_Presets IsNot Nothing Then
            ' Buttons are built only if the global preset data already exists; otherwise m_Presets
            ' stays unset until InitCustomPresets is called.
            InitCustomPresets()
        End If
    End Sub
#End Region

#Region "プリセット初期化"
    '   カスタムプリセットの初期化
    Public Sub InitCustomPresets()
        ' Rebuilds every button from G_Presets.Presets in its enumeration order; key and Index
        ' both come from this running counter.
        Dim i As Integer = 0
        ' Side is a third of the width less 12 pixels, rounded to Integer, e.g. width 300 gives
        ' 96.
        Dim btnWidth As Integer = (Me.Width - 12) / 3
        '   プリセットボタンコレクションを初期化
        Me.m_Presets = New Dictionary(Of Integer, CtlPicButton)()
        '   パネル上の全てのコントロールを削除
        Me.Controls.Clear()
        ' Buttons form two columns with a half-button left margin: with side 96, i = 0 lands at
        ' (48, 6), i = 1 at (144, 6) and i = 5 at (144, 198), as the row is i \ 2 and height
        ' equals the side set below.
        For Each Preset In G_Presets.Presets
            '   プリセットボタンを作成
            Dim pb As New CtlPicButton
            '   プリセットボタンをコレクションへ追加
            Me.m_Presets.Add(i, pb)
            '   プリセットボタンに通し番号を設定
            Me.m_Presets(i).Index = i
            '   表示モードによってプロパティを設定
            '   キャプションはプリセット名ではなくプリセットの説明とする
            '   2016/07/19 コンフィグモードの場合のみキャプションを表示するように変更
            If Me.DisplayMode = DisplayModeEnum.ConfigMode Then
                Me.m_Presets(i).IsShowCaption = True
                Me.m_Presets(i).CheckMode = True
            Else
                Me.m_Presets(i).IsShowCaption = False
                Me.m_Presets(i).CheckMode = False
            End If
            '   プリセットボタンの画像にプリセットで保存されているイメージをセット
            Dim path As String = System.Windows.Forms.Application.StartupPath & "\data\icons" & "\preset_" & Preset.PresetImage & ".png"
            ' A stored image number without an icon file falls back to the base image.
            If ExistsFile(path) Then
                '   ファイルが存在
                Me.m_Presets(i).Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(path)))
            Else
                '   ファイルが存在しない
                Me.m_Presets(i).Image = Me.PicBaseImage.Image
            End If
            '   プリセットボタンのサイズを設定
            Me.m_Presets(i).Size = New System.Drawing.Size(btnWidth, btnWidth)
            '   ノーマルイメージサイズを設定
            Me.m_Presets(i).NormalImageSize = btnWidth * 0.9
            '   プリセットボタンの名前を設定
            Me.m_Presets(i).Name = Preset.PresetName
            '   プリセットボタンのキャプションを設定
            Me.m_Presets(i).Caption = Preset.PresetTooltip
            '   ツールチップは言語データから取得する
            '   2016/07/21 追加
            Try
                ' Any exception from a missing language unit falls back to the preset description.
                Me.m_Presets(i).ToolTip = G_LangWK.GetUnit("commons").GetUnit("preset").GetUnit(Preset.PresetValue).GetText
            Catch ex As Exception
                Me.m_Presets(i).ToolTip = Preset.PresetTooltip
            End Try
            '   プリセットボタンをパネルに追加
            Me.Controls.Add(Me.m_Presets(i))
            '   プリセットボタンをパネル上に配置
            Me.m_Presets(i).Location = New Point((i Mod 2) * btnWidth + (btnWidth / 2), (i \ 2) * Me.m_Presets(i).Height + 6)

            '   プリセットボタンにプリセット設定データを設定
            CType(Me.m_Presets(i), Windows.Forms.Control).Tag = Preset
            '   クリックイベントを設定
            AddHandler Me.m_Presets(i).CheckedEvent, AddressOf Me.m_Presets_CheckedEvent
            ' Every button uses these same handler methods, which lets RemovePreset detach them
            ' with matching RemoveHandler calls.
            AddHandler CType(Me.m_Presets(i), Windows.Forms.Control).Click, AddressOf Me.m_Presets_ClickEvent
            '   インデックス更新
            i += 1
        Next
    End Sub
#End Region

#Region "プリセットのチェック状態が変化した場合"
    ''' <summary>
    ''' Makes the buttons act as a single choice: the sender takes the reported state and every
    ''' other button is unchecked. Each button's handler is detached while its Checked is set, so
    ''' the assignment cannot re-enter this method, then reattached.
    ''' </summary>
    Private Sub m_Presets_CheckedEvent(ByVal sender As Object, ByVal [checked] As Boolean)
        '   チェックされたボタン以外はチェックを外す
        For Each p In Me.m_Presets.Values
            '   クリックイベント一時停止
            RemoveHandler p.CheckedEvent, AddressOf Me.m_Presets_CheckedEvent
            If sender Is p Then
                '   チェックされたボタン
                p.Checked = [checked]
                ' Unchecking the selected button leaves no selection.
                If [checked] Then
                    '   選択状態を更新
                    Me.SelectedIndex = p.Index
                Else
                    '   選択解除
                    Me.SelectedIndex = -1
                End If
            Else
                p.Checked = False
            End If
            '   クリックイベント再開
            AddHandler p.CheckedEvent, AddressOf Me.m_Presets_CheckedEvent
        Next
        '   プリセット選択イベント発生
        RaiseEvent PresetSelectedEvent(CType(TryCast(sender, CtlPicButton), Windows.Forms.Control).Tag, [checked])
    End Sub

    Private Sub m_Presets_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        '   プリセットクリックイベント発生
        '   フォーカスイベントを動かすため
        RaiseEvent PresetClickEvent(CType(TryCast(sender, CtlPicButton), Windows.Forms.Control).Tag)
    End Sub
#End Region

#Region "プリセットの追加"
    '   プリセットを追加する
    '   2016/07/21 追加中
    Public Sub AddPreset()
        ' Needs m_Presets to exist, so InitCustomPresets must have run; appends one button at key
        ' Count plus a matching new preset in G_Presets.
        Dim i As Integer = 0
        Dim btnWidth As Integer = (Me.Width - 12) / 3
        Dim newPresetInfo As New ClsDBPresets.DBPresetInfo
        Me.m_Presets.Add(Me.m_Presets.Count, New CtlPicButton)
        '   追加されたプリセットボタンのインデックス
        i = Me.m_Presets.Count - 1
        '   プリセットをDBへも追加
        '   ユニークなidを振る
        newPresetInfo.PresetID = 0
        ' Takes the lowest unused PresetID from 0 up: with 0, 1 and 3 taken it picks 2, giving the
        ' name custom2.
        While G_Presets.ContainsPresetID(newPresetInfo.PresetID)
            newPresetInfo.PresetID += 1
        End While
        '   プリセット名
        newPresetInfo.PresetName = "custom" & newPresetInfo.PresetID
        '   説明文をそのままプリセット名にしておく
        newPresetInfo.PresetTooltip = newPresetInfo.PresetName
        '   表示画像はベース画像がセットされる
        newPresetInfo.PresetImage = -1
        ' PresetImage -1 means SelectedPresetImage reports preset_-1.png until another image is
        ' chosen.
        G_Presets.Add(newPresetInfo)
        '   プリセットボタンに通し番号を設定
        Me.m_Presets(i).Index = i
        '   表示モードによってプロパティを設定
        '   キャプションはプリセット名ではなくプリセットの説明とする
        '   2016/07/19 コンフィグモードの場合のみキャプションを表示するように変更
        If Me.DisplayMode = DisplayModeEnum.ConfigMode Then
            ' Same styling as InitCustomPresets, but the tooltip below is the plain description
            ' rather than language text until SetLang runs.
            Me.m_Presets(i).IsShowCaption = True
            Me.m_Presets(i).CheckMode = True
        Else
            Me.m_Presets(i).IsShowCaption = False
            Me.m_Presets(i).CheckMode = False
        End If
        '   プリセットボタンの画像にベースイメージをセット
        Me.m_Presets(i).Image = Me.PicBaseImage.Image
        '   プリセットボタンのサイズを設定
        Me.m_Presets(i).Size = New System.Drawing.Size(btnWidth, btnWidth)
        '   ノーマルイメージサイズを設定
        Me.m_Presets(i).NormalImageSize = btnWidth * 0.9
        '   プリセットボタンの名前を設定
        Me.m_Presets(i).Name = newPresetInfo.PresetName
        '   プリセットボタンのキャプションを設定
        Me.m_Presets(i).Caption = newPresetInfo.PresetTooltip
        '   ツールチップも設定
        Me.m_Presets(i).ToolTip = newPresetInfo.PresetTooltip
        '   プリセットボタンをパネルに追加
        Me.Controls.Add(Me.m_Presets(i))
        '   プリセットボタンをパネル上に配置
        Me.m_Presets(i).Location = New Point((i Mod 2) * btnWidth + (btnWidth / 2), (i \ 2) * Me.m_Presets(i).Height + 6)
        '   プリセットボタンにプリセット設定データを設定
        CType(Me.m_Presets(i), Windows.Forms.Control).Tag = newPresetInfo
        '   クリックイベントを設定
        AddHandler Me.m_Presets(i).CheckedEvent, AddressOf Me.m_Presets_CheckedEvent
        ' Selecting through SelectedIndex checks the new button.
        AddHandler CType(Me.m_Presets(i), Windows.Forms.Control).Click, AddressOf Me.m_Presets_ClickEvent
        '   追加されたプリセットを選択状態にする
        Me.SelectedIndex = i
    End Sub
#End Region

#Region "プリセットの削除"
    '   プリセットを削除する
    '   2016/07/21 追加中
    Public Sub RemovePreset()
        ' Requires a selection; with SelectedIndex -1 the lookup of key -1 throws. The selected
        ' button is removed and every later one moves one key down into the place of the one
        ' before it.
        Dim pb As CtlPicButton = Me.m_Presets(Me.SelectedIndex)
        Dim i As Integer = Me.SelectedIndex
        Dim tmpPoint As Point = CType(pb, Windows.Forms.Control).Location

        '   pbのチェックを外しておく
        pb.Checked = False
        '   pbの選択イベントを削除
        RemoveHandler pb.CheckedEvent, AddressOf Me.m_Presets_CheckedEvent
        '   pbのクリックイベントを削除
        RemoveHandler CType(pb, Windows.Forms.Control).Click, AddressOf Me.m_Presets_ClickEvent
        '   pbをプリセットコレクションから削除
        Me.m_Presets.Remove(i)

        '   削除されたpbより後ろにあるpbのイベントを再設定し一つ前にずらす必要がある
        For j As Integer = i + 1 To Me.m_Presets.Count
            '   ボタンコレクションの後続ボタンをコピー
            Dim tmpPb As CtlPicButton = Me.m_Presets(j)
            ' After the removal Count is one less, so the loop ends at the old last key. Example:
            ' five buttons with index 1 removed, buttons 2, 3 and 4 become keys 1, 2 and 3.
            Dim tmpPoint_ As Point = CType(tmpPb, Windows.Forms.Control).Location
            '   クリックイベントを削除
            RemoveHandler tmpPb.CheckedEvent, AddressOf Me.m_Presets_CheckedEvent
            RemoveHandler CType(tmpPb, Windows.Forms.Control).Click, AddressOf Me.m_Presets_ClickEvent
            '   ボタンコレクションから後続ボタンを削除
            Me.m_Presets.Remove(j)
            '   ボタンコレクションへ先行ボタンとして追加
            Me.m_Presets.Add(j - 1, tmpPb)
            '   Indexプロパティ設定
            Me.m_Presets(j - 1).Index = j - 1
            '   クリックイベント追加
            AddHandler Me.m_Presets(j - 1).CheckedEvent, AddressOf Me.m_Presets_CheckedEvent
            AddHandler CType(Me.m_Presets(j - 1), Windows.Forms.Control).Click, AddressOf Me.m_Presets_ClickEvent
            '   前の位置へずらす
            CType(Me.m_Presets(j - 1), Windows.Forms.Control).Location = tmpPoint
            ' This button's old place is carried to the next button in the chain.
            tmpPoint = tmpPoint_
        Next

        ' The store entry is removed by Name, which was set to PresetName. The stored selection
        ' index is left unchanged, so it now points at the button that moved into that slot, or
        ' reads -1 if the last one was removed.
        Me.Controls.Remove(pb)
        G_Presets.Remove(CType(pb, Windows.Forms.Control).Name)
    End Sub
#End Region

#Region "プリセットの保存"
    '   パネル上の全てのプリセットをDBへ保存する
    '   DBの内容は全て上書きされる
    Public Sub SavePresets()
        '   プリセットDBにプリセット情報が保持されている
        '   プリセットボタンにもコピーが存在するのでここで更新する
        For Each pb In Me.m_Presets.Values
            ' PresetOrder comes from Index, not from dictionary enumeration, whose order after
            ' RemovePreset's remove-and-add is not guaranteed to follow the keys.
            Dim preset As ClsDBPresets.DBPresetInfo = CType(CType(pb, Windows.Forms.Control).Tag, ClsDBPresets.DBPresetInfo)
            '   プリセットの並び順を設定する
            preset.PresetOrder = pb.Index
            ' The Tag overwrites the store entry with the same PresetName; once all are written
            ' the store is saved and SetLang refreshes tooltips.
            G_Presets.Presets(preset.PresetName) = preset
        Next
        '   プリセットDBに保存
        G_Presets.SavePresets()

        '   キャプションの再描画
        SetLang()
    End Sub

#End Region

#Region "言語を設定する"
    '   プリセットのツールチップを設定

    Public Sub SetLang()
        ' Nothing to do before buttons exist; otherwise each tooltip is reloaded from the language
        ' entry for PresetValue, or the description if that lookup throws.
        If Me.m_Presets Is Nothing Then Exit Sub
        For Each pb In Me.m_Presets.Values
            Dim preset = CType(CType(pb, Windows.Forms.Control).Tag, ClsDBPresets.DBPresetInfo)
            '   ツールチップは言語データから取得する
            '   2016/07/21 追加
            Try
                pb.ToolTip = G_LangWK.GetUnit("commons").GetUnit("preset").GetUnit(preset.PresetValue).GetText
            Catch ex As Exception
                pb.ToolTip = preset.PresetTooltip
            End Try

        Next
    End Sub
#End Region

End Class
