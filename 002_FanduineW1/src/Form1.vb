''' <summary>
''' Programs an AVR microcontroller through an FT232RL running in synchronous bit-bang mode, using
''' either the LV path (when Mode_LVSP is checked) or the HV path. Each button or list event runs
''' the same sequence. FT232R_Open opens the adapter and AVR_Open enters programming mode. Fuse,
''' signature, flash or EEPROM routines run next. AVR_Close and FT232R_Close then shut down in
''' reverse order, and AVR_FT232R_CloseAfterError cleans up when an AVR_RW_Exception stops the
''' sequence. Flash and EEPROM images are parsed from Intel HEX files into FileData, cut into padded
''' pages in WriteData, written page by page, then read back and compared. Every AVR command becomes
''' a stream of port bytes, two per clocked bit. The adapter returns one sampled byte per written
''' byte, and the MISO or SDO bits are rebuilt from those samples. Low-level routines report through
''' an er out parameter, and the routines above them turn a failure into an exception that carries a
''' resource message.
''' </summary>
Public Class Form1

    '--------------------------
    '2013/1/23
    'AVR Writer for Fanduino
    '--------------------------

#Region "Declare Varibale"
    'ATmeyaのデバイスコード
    Const Sig_mega88 = 2003722   'Fuse=11011111
    ''' <summary>
    ''' Sig_to_Target compares these constants against the three signature bytes packed as byte1 ×
    ''' 65536 + byte2 × 256 + byte3. Each P variant selects the same device radio button as its base
    ''' part.
    ''' </summary>
    Const Sig_mega88P = 2003727
    Const Sig_mega168 = 2003974
    Const Sig_mega168P = 2003979
    Const Sig_mega328P = 2004239

    'ATtinyのデバイスコード
    Const Sig_tiny85 = 2003723

    'ATmeyaのFuseコード
    Const Fuse_mega88 = 14546943
    ''' <summary>
    ''' FuseSet splits each fuse constant into three bytes: bits 16-23 become the high fuse, bits
    ''' 8-15 the low fuse and bits 0-7 the extended fuse.
    ''' </summary>
    Const Fuse_mega168 = 14546943
    Const Fuse_mega328P = 14546941
    Const Fuse_mega328P_Rev7 = 14545661
    'ATtinyのFuseコード
    Const Fuse_tiny85 = 6152703
    ''' <summary>
    ''' AutoFuse falls back to this value whenever none of the listed parts is checked, which
    ''' includes the OtherDevice buttons set after an unrecognised signature.
    ''' </summary>
    Const Fuse_otherDev = 14545663    'Other

    '----------------------------------
    'FanduinoのFT232RL各ピンとの信号確認
    '----------------------------------
    'PWR  = D0
    'LED  = D4
    'SHDN = D1
    'RST  = C7
    'MOSI = B6
    'MISO = D3
    'SCK  = D5
    'SDI  = A6
    'SDO  = A5
    'SII  = D3
    'SCI  = D2
    '=======================================

    'アダプタで使用するピン
    Const PWR As Byte = 0          'L=on     H=off      Power on    B0
    ''' <summary>
    ''' These are bit positions inside the bit-bang port byte. The routines below use literal masks
    ''' that match them: &amp;H40 is bit 6 (MOSI or SDI), &amp;H20 is bit 5 (SCK in LV, SDO in HV),
    ''' &amp;H8 is bit 3 (MISO or SII) and &amp;H4 is bit 2 (SCI). Bit 4 carries the LED level, bit
    ''' 7 RST and bit 0 PWR.
    ''' </summary>
    Const LED As Byte = 4          'L=on     H=off      Program Led D4
    Const SHDN As Byte = 1         'L=on     H=off      +Power      D1
    Const RST As Byte = 7          'L=0V     H=5V       Reset       C7

    '同じピンで異なる符号の信号を出力するもの 両信号を足した
    Const MOSI As Byte = 6         'H are High       LV     
    Const MISO As Byte = 3         'H are High       HV Mode only
    Const SCK As Byte = 5          'H are High       LV
    'FT232RL
    Const SDI As Byte = 6
    Const SDO As Byte = 5
    Const SII As Byte = 3
    Const SCI As Byte = 2

    '子機電源
    Const PWR_ON As Byte = &HFE
    ''' <summary>
    ''' &amp;HFF raises every line at once. AVR_Disable_LV writes exactly this byte, which matches
    ''' both PWR_OFF and RST_5V.
    ''' </summary>
    Const PWR_OFF As Byte = &HFF

    'RSTピンの設定
    'LVモード: L=0V  H=5V HVモード:L=0V  H=0V
    Const RST_0V As Byte = &H7F
    Const RST_5V As Byte = &HFF
    'HVモード: L=0V  H=＋12V
    Const RST_12V As Byte = &HFD

    'LEDピンの設定
    '信号レベルが逆なのでtrue/Falseが逆になっている
    '信号　L=on  H=off
    Const LED_ON As Byte = &HFF 'LEDのon制御信号(D4=H)
    ''' <summary>
    ''' &amp;HEF differs from &amp;HFF only in bit 4. The instruction builders clear the LED bit the
    ''' same way, with And &amp;HEF, on all but the marked bytes.
    ''' </summary>
    Const LED_OFF As Byte = &HEF 'LEDのoff制御信号(D4=L)

    'メモリーアクセスパラメータ
    'AVRの書き込みページサイズ(16bit単位)　* pageadr / 2
    '各デバイスの判別が難しいので、アドレスとデータを使って書き込む
    Const PageEEPROM As Integer = 4
    ''' <summary>
    ''' Flash page sizes count 16-bit words, while PageEEPROM counts bytes. PageFlash16k also sizes
    ''' WriteBuff, ReadBuff and the second dimension of WriteData, so no page may exceed 64 entries.
    ''' </summary>
    Const PageFlash2k As Integer = 16
    Const PageFlash8k As Integer = 32
    Const PageFlash16k As Integer = 64
    '--------------------------
    Const AVR_Is_Ready As Integer = 1
    Const AVR_Is_Busy As Integer = 0
    Const ERR_Valid As Integer = 0
    Const ERR_Invalid As Integer = 1

    Public Adr As Integer
    Public Bar As Integer
    ''' <summary>
    ''' WriteData holds the page image: the first index is the page counted from BgnPageNum, the
    ''' second the word (flash) or byte (EEPROM) within it. 256 rows of 64 words cover 32768 bytes.
    ''' Write_Flash and Write_EEP both refill it, so after a run it holds the last operation's
    ''' pages.
    ''' </summary>
    Public WriteData(255, PageFlash16k - 1) As Integer
    Public ReadData(255, PageFlash16k - 1) As Integer
    ''' <summary>
    ''' WriteBuff receives one page copied out of WriteData for the write routines, and ReadBuff
    ''' receives the page read back for comparison. Both have PageFlash16k + 1 entries.
    ''' </summary>
    Public WriteBuff(PageFlash16k) As Integer  '書き込みデータ
    Public ReadBuff(PageFlash16k) As Integer    '読み込みデータ 
    Public BuffLength As Integer
    ''' <summary>
    ''' FileData holds the image bytes contiguously, with index 0 at address BgnAdr.
    ''' Read_HEXEEP_File fills gaps between records with &amp;HFF. Its 33001 entries bound the span
    ''' from the first to the last address in a file.
    ''' </summary>
    Public FileData(33000) As Byte  'HEXファイルデータ
    ''' <summary>
    ''' Write_Fuse sets these fields: the W bytes are parsed from the fuse text boxes, and the R
    ''' bytes are read back from the chip for the three-way comparison.
    ''' </summary>
    Public HFuseByteW As Byte 'Write Fuse High Byte
    Public LFuseByteW As Byte 'Write Fuse Low Byte
    Public EFuseByteW As Byte 'Write Fuse Extended Byte
    Public HFuseByteR As Byte 'Read Fuse High Byte
    Public LFuseByteR As Byte 'Read Fuse Low Byte
    Public EFuseByteR As Byte 'Read Fuse Extended Byte
    ''' <summary>
    ''' BgnAdr and EndAdr are the inclusive first and last byte addresses of the loaded image.
    ''' Read_HEXEEP_File sets them through its ByRef parameters.
    ''' </summary>
    Public BgnAdr As Integer '書き込みページ先頭アドレス
    Public EndAdr As Integer '書き込みページ終端アドレス
    ''' <summary>
    ''' Page numbers holding BgnAdr and EndAdr. A flash page spans PageFlashSize × 2 bytes and an
    ''' EEPROM page spans PageEEPROM bytes.
    ''' </summary>
    Public BgnPageNum As Integer '開始ページ番号
    Public EndPageNum As Integer '終了ページ番号
    Public BgnPageAdr As Integer '開始ページアドレス
    Public EndPageAdr As Integer '終了ページアドレス
    ''' <summary>
    ''' Scratch byte addresses of a flash word's low and high byte, used while Write_Flash builds
    ''' and verifies pages.
    ''' </summary>
    Public LAdr As Integer '下位アドレス
    Public HAdr As Integer '上位アドレス

    'FT232RL関連
    Dim FT_Handle As Integer 'デバイスハンドル
    ''' <summary>
    ''' Holds the result of the most recent D2XX call. The shared FT_Handle above comes from
    ''' FT232R_Open and is used by every later FT_ call until FT232R_Close.
    ''' </summary>
    Dim FT_Status As Integer 'FT232RLの状態
    Dim FT_Device_Count As Integer 'デバイス数
    Dim FT_Serial_Number As String 'デバイスのシリアル番号
    Dim FT_Description As String 'デバイスの説明
    Dim FT_Type As String 'デバイスのタイプ

    '変数、定数
    Const FT_OK As Integer = 0 'ステータス:オーケー
    ''' <summary>
    ''' Flag values from the D2XX API. FT_OPEN_BY_SERIAL_NUMBER serves two purposes: it is the
    ''' FT_OpenEx flag, and combined with FT_LIST_BY_INDEX it makes FT_ListDevices return a serial
    ''' number.
    ''' </summary>
    Const FT_OPEN_BY_SERIAL_NUMBER As Integer = 1 'シリアル番号でオープン
    Const FT_OPEN_BY_DESCRIPTION As Integer = 2 '説明でオープン
    Const FT_LIST_NUMBER_ONLY As Integer = &H80000000
    Const FT_LIST_BY_INDEX As Integer = &H40000000
    Const FT_LIST_ALL As Integer = &H20000000
    ''' <summary>
    ''' Added together (3), these purge both the receive and the transmit buffers before each
    ''' bit-bang exchange.
    ''' </summary>
    Const FT_PURGE_RX As Integer = 1
    Const FT_PURGE_TX As Integer = 2

    'FT_GetNumberOfDevices(&lngNumberOfDevices, vbNullString, FT_LIST_NUMBER_ONLY)を実現

#Region "FT232RL制御関数"
    '
    Private Declare Function FT_GetNumberOfDevices Lib "FTD2XX.DLL" _
     Alias "FT_ListDevices" (ByRef lngNumberOfDevices As Integer, _
                             ByVal pvArg2 As String, ByVal lngFlags As Integer) As Integer

    'FT_GetDeviceString(i,lpszDeviceString,FT_LIST_BY_INDEX)を実現
    '変数はlpszDeviceStringに値を戻す。
    Private Declare Function FT_GetDeviceString Lib "FTD2XX.DLL" _
     Alias "FT_ListDevices" (ByVal lngDeviceIndex As Integer, ByVal lpszDeviceString As String, ByVal lngFlags As Integer) As Integer

    'FT_GetDeviceInfo FT_Open()に対応したFunction
    '変数pucSerialNumberとpucDescriptionに値を戻す
    Private Declare Function FT_GetDeviceInfo Lib "FTD2XX.DLL" _
     Alias "FT_GetDeviceInfo" (ByVal lngHandle As Integer, ByRef lngFT_Type As Integer, ByRef lngID As Integer, ByVal pucSerialNumber As String, _
                               ByVal pucDescription As String, ByRef pvDummy As Byte) As Integer
    '
    Private Declare Function FT_ResetDevice Lib "FTD2XX.DLL" (ByVal lngHandle As Integer) As Integer
    '
    Private Declare Function FT_SetBitMode Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal ucMask As Byte, ByVal ucEnable As Byte) As Integer

    'FT_ListDevices(ByVal Int lngNumberOfDevices, ByVal String pvArg2, ByVal Int lngFlags)を実現
    '変数はlngNumberOfDevicesに値を戻す
    Private Declare Function FT_ListDevices Lib "FTD2XX.DLL" (ByRef lngNumberOfDevices As Integer, ByVal pvArg2 As String, ByVal lngFlags As Integer) As Integer
    '
    Private Declare Function FT_OpenByIndex Lib "FTD2XX.DLL" _
    Alias "FT_Open" (ByVal intDeviceNumber As Integer, ByRef lngHandle As Integer) As Integer

    '
    Private Declare Function FT_OpenByDescription Lib "FTD2XX.DLL" _
    Alias "FT_OpenEx" (ByVal Description As String, ByVal lngFlags As Integer, ByRef lngHandle As Integer) As Integer
    ''' <summary>
    ''' This is a second alias of FT_OpenEx. With FT_OPEN_BY_SERIAL_NUMBER the string is matched as
    ''' a serial number, and FT232R_Open passes the text selected in the FT232RL_Serial list.
    ''' </summary>
    Private Declare Function FT_OpenBySerialNumber Lib "FTD2XX.DLL" _
    Alias "FT_OpenEx" (ByVal SerialNumber As String, ByVal lngFlags As Integer, ByRef lngHandle As Integer) As Integer



    '
    Private Declare Function FT_Close Lib "FTD2XX.DLL" (ByVal lngHandle As Integer) As Integer

    '
    Private Declare Function FT_SetBaudRate Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal lngBaudRate As Integer) As Integer

    '
    Private Declare Function FT_Write Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal lpszBuffer() As Byte, ByVal lngBufferSize As Integer, ByRef lngBytesWritten As Integer) As Integer

    '
    Private Declare Function FT_Read Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal lpszBuffer() As Byte, ByVal lngBufferSize As Integer, ByRef lngBytesReturned As Integer) As Integer

    '
    Private Declare Function FT_Purge Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal lngMask As Integer) As Integer

    '
    Private Declare Function FT_GetBitMode Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByRef intData As Byte) As Integer

    '
    Private Declare Function FT_SetUSBParameters Lib "FTD2XX.DLL" (ByVal lngHandle As Integer, ByVal inTransferSize As Integer, ByVal outTransferSize As Integer) As Integer
#End Region

#End Region

    ''' <summary>
    ''' Saves the three path fields before exiting, so the next Form1_Load restores them.
    ''' </summary>
    Private Sub Close_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Close_Button.Click
        'Applicationの終了
        Save_Config()
        Application.Exit()
    End Sub


    ''' <summary>
    ''' Restores the folder and file names stored by Save_Config. Loading the form does not touch
    ''' the adapter.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Load_Config()

    End Sub

    ''' <summary>
    ''' Copies the three text fields into My.Settings. Load_Config is its exact mirror, so a new
    ''' persisted field must be added to both.
    ''' </summary>
    Private Sub Save_Config()
        My.Settings.FirmFolder = FirmwareFolder.Text
        My.Settings.FlashFile = FlashProgram.Text
        My.Settings.EEPFile = EEPROMData.Text
    End Sub

    Private Sub Load_Config()
        FirmwareFolder.Text = My.Settings.FirmFolder
        FlashProgram.Text = My.Settings.FlashFile
        EEPROMData.Text = My.Settings.EEPFile
    End Sub

    ''' <summary>
    ''' Rebuilds the adapter list on each click. FT_ListDevices is called once for the count and
    ''' then once per index to fetch a serial number. An index whose call fails is left out, so list
    ''' positions need not match device indexes. FT232R_Open opens by the selected text rather than
    ''' by position, so that mismatch does not matter.
    ''' </summary>
    Private Sub FT232RL_Serial_Clicked(sender As System.Object, e As System.EventArgs) Handles FT232RL_Serial.Click

        Dim i As Integer
        Dim FT232Serial As String
        Dim NumDevs As Integer

        With Me.FT232RL_Serial
            ' DropDownList prevents typing, so FT232RL_Serial.Text can only come from the entries
            ' added below.
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
        End With

        '接続されているデバイス数の取得と表示
        FT_Status = FT_GetNumberOfDevices(NumDevs, vbNullChar, FT_LIST_NUMBER_ONLY)
        ' FT_LIST_NUMBER_ONLY makes the call above store the device count in NumDevs, with
        ' vbNullChar filling the unused string argument. With zero devices the loop below does not
        ' run and the list stays empty.
        If FT_Status <> FT_OK Then
            MsgBox(My.Resources.ErrConnectFT232RL)
        Else
            For i = 0 To (NumDevs - 1)
                ' Space(8) provides an eight-character string for the DLL to write the serial
                ' number into. The resulting string is added to the list as it is.
                FT232Serial = Space(8)
                FT_Status = FT_GetDeviceString(i, FT232Serial, FT_LIST_BY_INDEX Or FT_OPEN_BY_SERIAL_NUMBER)
                'シリアル番号の読みとりが成功した場合
                If FT_Status = FT_OK Then
                    Me.FT232RL_Serial.Items.Add(FT232Serial)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Choosing an adapter opens it, reads fuses and signature, and closes it again, also when a
    ''' step fails. Any exception is shown, not only AVR_RW_Exception.
    ''' </summary>
    Private Sub FT232RL_Serial_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FT232RL_Serial.SelectedIndexChanged
        Try
            FT232R_Open()
            AVR_Open()
            ' Fuses are read before the signature. Sig_to_Target ends by checking a device button
            ' and calling AutoFuse, which rewrites the HFuse, LFuse and EFuse boxes, while
            ' FuseRead keeps the values read from the chip.
            Read_Fuse()
            Read_Signature()
            ' Programming mode is left before the adapter is closed, the reverse of the opening
            ' order.
            AVR_Close()
            FT232R_Close()
        Catch ex As Exception
            AVR_FT232R_CloseAfterError()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "FanduineW1")
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then writes fuses, flash and EEPROM in that order. An
    ''' AVR_RW_Exception stops the whole sequence at the failing step and closes the adapter.
    ''' </summary>
    Private Sub Firm_write_Click(sender As System.Object, e As System.EventArgs) Handles Firm_write.Click

        ' All three bars restart at zero, and a step whose check box is clear leaves its bar at
        ' zero.
        ProgressBar_Fuse.Value = 0
        ProgressBar_Flash.Value = 0
        ProgressBar_EEPROM.Value = 0

        Try
            ' Declining returns before the adapter is opened, so there is nothing to close.
            If MsgBoxResult.Yes <> MsgBox(My.Resources.MsgWriteOK, MsgBoxStyle.YesNo, "FanduineW1") Then
                Return
            End If
            FT232R_Open()
            AVR_Open()

            'ヒューズビットの書き込み
            If CheckBox_Fuse.CheckState = CheckState.Checked Then
                ' Fuses are handled first. An exception from Write_Fuse therefore ends the run
                ' before Write_Flash erases anything.
                Write_Fuse()
            End If
            'フラッシュメモリの書き込み(プログラム)
            If CheckBox_Flash.CheckState = CheckState.Checked Then
                ' Write_Flash begins with a chip erase that, by its own note, clears EEPROM as
                ' well. The check box handlers keep CheckBox_EEPROM on while flash is checked, so
                ' the EEPROM image is written back afterwards.
                Write_Flash()
            End If
            'EEPROMの書き込み(パスワード登録)
            If CheckBox_EEPROM.CheckState = CheckState.Checked Then
                Write_EEP()
            End If
            AVR_Close()
            FT232R_Close()
            MsgBox(My.Resources.MsgwriteSuccess, MsgBoxStyle.OkOnly, "FanduineW1")

        Catch ex As AVR_RW_Exception
            AVR_FT232R_CloseAfterError()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "FanduineW1")
        End Try

    End Sub

    ''' <summary>
    ''' Despite its name, this handles the board revision buttons. Of these, only Fuse_Rev7 changes
    ''' AutoFuse's result, and only when ATmega328P is checked. Radio buttons raise CheckedChanged
    ''' for both the newly checked and the unchecked button, so AutoFuse runs twice per change and
    ''' gives the same result both times.
    ''' </summary>
    Private Sub Fuse_Dev_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Fuse_Rev7.CheckedChanged, Fuse_Other.CheckedChanged, Fuse_Rev8.CheckedChanged, Fuse_Rev4.CheckedChanged
        AutoFuse()
    End Sub

    ''' <summary>
    ''' Handles the device buttons. Sig_to_Target also arrives here when it checks a button after a
    ''' signature read.
    ''' </summary>
    Private Sub Fuse_Rev_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ATmega88.CheckedChanged, ATmega168.CheckedChanged, ATmega328P.CheckedChanged, ATtiny85.CheckedChanged, OtherDevice16kB.CheckedChanged, OtherDevice2kB.CheckedChanged, OtherDevice8kB.CheckedChanged
        'デバイス選択後、ヒューズを自動選別する
        AutoFuse()
    End Sub

    ''' <summary>
    ''' Picks a packed fuse value from the first checked device, in the order shown; all three
    ''' OtherDevice buttons fall to Fuse_otherDev. The result only overwrites the HFuse, LFuse and
    ''' EFuse text boxes, which Write_Fuse later parses, so hand edits there are replaced on any
    ''' device or revision change.
    ''' </summary>
    Private Sub AutoFuse()
        Dim Fuse As Integer
        If ATmega88.Checked Then
            Fuse = Fuse_mega88

        ElseIf ATmega168.Checked Then
            Fuse = Fuse_mega168

        ElseIf ATmega328P.Checked Then
            If Fuse_Rev7.Checked Then
                Fuse = Fuse_mega328P_Rev7
            Else
                Fuse = Fuse_mega328P
            End If

        ElseIf ATtiny85.Checked Then
            Fuse = Fuse_tiny85

        Else
            Fuse = Fuse_otherDev

        End If

        FuseSet(Fuse)

    End Sub

    ''' <summary>
    ''' Shows each byte in upper-case hex without a leading zero. For example, &amp;H0A0B0C gives A,
    ''' B and C. Convert.ToByte(text, 16) in Write_Fuse reads such one-digit values back correctly.
    ''' </summary>
    Private Sub FuseSet(Fuse As Integer)
        HFuse.Text = Convert.ToString((CByte((Fuse >> 16) And &HFF)), 16).ToUpper
        LFuse.Text = Convert.ToString((CByte((Fuse >> 8) And &HFF)), 16).ToUpper
        EFuse.Text = Convert.ToString((CByte((Fuse >> 0) And &HFF)), 16).ToUpper
    End Sub

#Region "HEXEEPファイルへのパスの指定"
    ''' <summary>
    ''' Dir returns the first file name matching the pattern, without its folder, or an empty string
    ''' when nothing matches; Read_HEXEEP_File later joins folder and name with a backslash. Both
    ''' Dir calls also run when the dialog is cancelled, and then they search the folder already
    ''' shown in the text box.
    ''' </summary>
    Private Sub FirmFolder_Click(sender As System.Object, e As System.EventArgs) Handles FirmFolder_Button.Click
        'HEXファイルのフォルダーを指定する
        Dim Firmfolder As New FolderBrowserDialog

        '新しいフォルダーを作成する表示を禁止にする
        Firmfolder.ShowNewFolderButton = False

        If Firmfolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FirmwareFolder.Text = Firmfolder.SelectedPath
        End If

        'フォルダー内のファイル名の取得 プログラムメモリ
        FlashProgram.Text = Dir(FirmwareFolder.Text & "\" & "*.HEX")

        'フォルダー内のファイル名の取得 EEPROM
        EEPROMData.Text = Dir(FirmwareFolder.Text & "\" & "*.EEP")

    End Sub
#End Region

#Region "EEPROM及びプログラムメモリーの書き込み設定に関する事項"
    ''' <summary>
    ''' Checking flash also checks EEPROM. That assignment raises CheckBox_EEPROM_CheckedChanged,
    ''' which finds EEPROM already checked and changes nothing.
    ''' </summary>
    Private Sub CheckBox_Flash_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_Flash.CheckedChanged
        '両者の連動を確認する
        If CheckBox_Flash.Checked Then
            CheckBox_EEPROM.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Unchecking EEPROM while flash is checked turns it straight back on. The assignment raises
    ''' this handler once more, and that second call sees True and stops.
    ''' </summary>
    Private Sub CheckBox_EEPROM_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_EEPROM.CheckedChanged
        '両者の連動を確認する
        If CheckBox_Flash.Checked Then
            CheckBox_EEPROM.Checked = True
        End If
    End Sub

#End Region

#Region "デバイスの読み込み"
    ''' <summary>
    ''' Signature(4) leaves index 0 unused, because both readers store signature addresses 0 to 2 at
    ''' indexes 1 to 3. A read failure throws before any control on the form changes.
    ''' </summary>
    Private Sub Read_Signature()
        Dim er As Integer
        Dim Signature(4) As Byte 'デバイス情報とヒューズビットの読み込み用

        If Mode_LVSP.Checked Then
            AVR_ReadSignature_LV(Signature, er)
        Else
            AVR_ReadSignature_HV(Signature, er)
        End If
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrReadSignature)
        End If

        Sig_to_Target(Signature)
    End Sub

    ''' <summary>
    ''' Packs bytes 1 to 3 into one integer and checks the matching device button. For example,
    ''' bytes &amp;H12, &amp;H34 and &amp;H56 give &amp;H123456 = 1193046, which matches no
    ''' constant. A message is then shown and OtherDevice8kB is checked, which means 32-word flash
    ''' pages and Fuse_otherDev. SignatureRead shows each byte without a leading zero, so &amp;H05
    ''' appears as 5.
    ''' </summary>
    Private Sub Sig_to_Target(ByRef Sigbyte() As Byte)

        Dim signature As Integer
        signature = Sigbyte(1) * 256 * 256 + Sigbyte(2) * 256 + Sigbyte(3)

        SignatureRead.Text = String.Format("{0:x} {1:x} {2:x}", Sigbyte(1), Sigbyte(2), Sigbyte(3)).ToUpper
        Select Case signature
            Case Sig_mega88
                ATmega88.Checked = True
            Case Sig_mega88P
                ATmega88.Checked = True
            Case Sig_mega168
                ATmega168.Checked = True
            Case Sig_mega168P
                ATmega168.Checked = True
            Case Sig_mega328P
                ATmega328P.Checked = True
            Case Sig_tiny85
                ATtiny85.Checked = True
            Case Else
                'サポートされないマイコンはエラーとなる。 未操作となる
                MsgBox(My.Resources.ErrUnsuportedDevice, MsgBoxStyle.Critical, "FanduineW1")
                OtherDevice8kB.Checked = True

        End Select
        ' AutoFuse is called here as well because checking a button that is already checked raises
        ' no CheckedChanged. This keeps the fuse boxes in step with the detected device in every
        ' case.
        AutoFuse()

    End Sub

    ''' <summary>
    ''' Reads the three fuse bytes in the selected mode and shows them as high, low and extended
    ''' separated by spaces. Inside this method, the local HFuse, LFuse and EFuse variables shadow
    ''' the text boxes of the same names.
    ''' </summary>
    Private Sub Read_Fuse()
        Dim er As Integer
        Dim HFuse As Byte 'Fuse Hight Byte
        Dim LFuse As Byte 'Fuse Low Byte 
        Dim EFuse As Byte 'Fuse Extended Byte

        If Mode_LVSP.Checked Then
            AVR_ReadFuse_LV(HFuse, LFuse, EFuse, er)
        Else
            AVR_ReadFuse_HV(HFuse, LFuse, EFuse, er)
        End If
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrReadFuse)
        End If

        FuseRead.Text = Convert.ToString(HFuse, 16).ToUpper & " "
        FuseRead.Text &= Convert.ToString(LFuse, 16).ToUpper & " "
        FuseRead.Text &= Convert.ToString(EFuse, 16).ToUpper

        ' Update repaints the label at once, because the UI thread stays busy with adapter traffic
        ' until the event handler returns.
        FuseRead.Update()

    End Sub

    'ヒューズビットは16進数表記で入力する
    Private Sub Write_Fuse()
        ' Parses the three boxes as hex, writes them, reads them back, and requires all three
        ' bytes to match. Any parse failure is reported as ErrInputFuse, including an empty box or
        ' a value above FF. FuseRead shows the read-back bytes whether or not they match.
        Dim er As Integer
        Try
            HFuseByteW = Convert.ToByte(Me.HFuse.Text, 16)
            LFuseByteW = Convert.ToByte(Me.LFuse.Text, 16)
            EFuseByteW = Convert.ToByte(Me.EFuse.Text, 16)
        Catch ex As Exception
            Throw New AVR_RW_Exception(My.Resources.ErrInputFuse)
        End Try

        ' Only the LV path refuses a high fuse below &H80, that is, one with bit 7 clear, and it
        ' does so before anything is written. The HV path writes any value.
        If Mode_LVSP.Checked Then
            'LVモードの時の書き込みを行う。
            '誤ったHFuseの書き込みによるAVRの書き込み不能を避ける
            If HFuseByteW < &H80 Then
                Throw New AVR_RW_Exception(My.Resources.ErrHFuseLimit)
            End If
            AVR_WriteFuse_LV(HFuseByteW, LFuseByteW, EFuseByteW, er)

        Else
            AVR_WriteFuse_HV(HFuseByteW, LFuseByteW, EFuseByteW, er)

        End If

        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrWriteFuse)
        End If

        'Fuseの読み出し
        If Mode_LVSP.Checked Then
            AVR_ReadFuse_LV(HFuseByteR, LFuseByteR, EFuseByteR, er)
        Else
            AVR_ReadFuse_HV(HFuseByteR, LFuseByteR, EFuseByteR, er)
        End If
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrReadFuse)
        End If

        FuseRead.Text = Convert.ToString(HFuseByteR, 16).ToUpper & " "
        FuseRead.Text &= Convert.ToString(LFuseByteR, 16).ToUpper & " "
        FuseRead.Text &= Convert.ToString(EFuseByteR, 16).ToUpper
        FuseRead.Update()

        If (HFuseByteW = HFuseByteR) And (LFuseByteW = LFuseByteR) And (EFuseByteW = EFuseByteR) Then
            'ヒューズビットが正しく書き込まれたことを確認してからProgressBarをつくる。
            ProgressBar_Fuse.Value = 100
        Else
            ProgressBar_Fuse.Value = 0
            Throw New AVR_RW_Exception(My.Resources.ErrFailWriteFuse)
        End If

    End Sub

#End Region

#Region "プログラムの書き込み"
    ''' <summary>
    ''' Erases the chip, loads the flash HEX image, builds whole pages in WriteData, writes them,
    ''' and then reads each page back and compares it. The page size in words comes from the device
    ''' buttons, with OtherDevice16kB reaching the final Else. Progress runs from 0 to 50 while
    ''' writing and from 50 to 100 while verifying.
    ''' </summary>
    Private Sub Write_Flash()
        Dim er As Integer
        Dim i As Integer
        Dim j As Integer
        ' PageFlashSize is a Byte, which holds the 16, 32 or 64 word counts. The page arithmetic
        ' below still produces Integer results because it mixes in Integer fields.
        Dim PageFlashSize As Byte

        If ATmega88.Checked Or ATtiny85.Checked Or OtherDevice8kB.Checked Then
            PageFlashSize = PageFlash8k

        ElseIf ATmega168.Checked Or ATmega328P.Checked Then
            PageFlashSize = PageFlash16k

        ElseIf OtherDevice2kB.Checked Then
            PageFlashSize = PageFlash2k

        ElseIf OtherDevice8kB.Checked Then
            PageFlashSize = PageFlash8k

        Else
            PageFlashSize = PageFlash16k

        End If

        If Mode_LVSP.Checked Then
            AVR_Erase_LV(er)   '一旦フラッシュ、EEPROMをすべて消去するるため、EEPROMの書き込みはLoadHEXROMWriteprograme 内で行う
        Else
            AVR_Erase_HV(er)
        End If

        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrEraseAVR)
        End If

        'ファイルからすべてのデータを一旦FileDataに格納する。
        Read_HEXEEP_File(1, FileData, BgnAdr, EndAdr, er)
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrReadFlashFile)
        End If

        ' A page holds PageFlashSize × 2 bytes; the first and last pages are those that hold BgnAdr
        ' and EndAdr. Example: 64-word pages, BgnAdr &H1C0 and EndAdr 1000 give pages 3-7.
        BgnPageNum = BgnAdr \ (PageFlashSize * 2)
        EndPageNum = EndAdr \ (PageFlashSize * 2)
        BgnPageAdr = CInt((BgnAdr / 2) - (BgnPageNum * PageFlashSize))
        EndPageAdr = CInt((EndAdr / 2) - (EndPageNum * PageFlashSize))

        'AVRメモリーにWords単位で書き込む。Wordsを作る。
        For i = 0 To EndPageNum - BgnPageNum
            ' Every page is filled completely. Words outside the file's range become &HFFFF, the
            ' same value the erase leaves, so writing them does not change those words.
            For j = 0 To PageFlashSize - 1
                ' LAdr and HAdr are byte addresses of the low and high byte of word j in page
                ' BgnPageNum + i.
                ' The word is built little-endian: the low byte comes from the even address and
                ' the high byte from the next one.
                LAdr = ((BgnPageNum + i) * PageFlashSize + j) * 2  '下位アドレス
                HAdr = LAdr + 1                     '上位アドレス
                '書き込みデータの設定
                'Flashデータは最下位ビットが下位アドレスのデータ(Hex&255)
                '上位ビットが下位アドレスデータ(Hex \256 Xor 255) 
                If (LAdr >= BgnAdr) And (LAdr <= EndAdr) Then
                    ' FileData is indexed from BgnAdr. Example with BgnAdr &H1C0 and 64-word
                    ' pages: page 3, word 0 has LAdr 384, which is below BgnAdr, so it becomes
                    ' &HFFFF. Word 32 has LAdr 448 and takes FileData(0) as its low byte and
                    ' FileData(1) as its high byte.
                    WriteData(i, j) = FileData(LAdr - BgnAdr)
                Else
                    WriteData(i, j) = &HFF
                End If
                If (HAdr >= BgnAdr) And (HAdr <= EndAdr) Then
                    WriteData(i, j) += FileData(HAdr - BgnAdr) * &H100
                Else
                    WriteData(i, j) += &HFF00
                End If
            Next
        Next

        'フラッシュメモリの書き込み
        For i = 0 To EndPageNum - BgnPageNum

            For j = 0 To PageFlashSize - 1
                WriteBuff(j) = WriteData(i, j)
            Next

            ' Adr is the page's first word address; for example, page 3 of a 64-word layout starts
            ' at word 192. Both write routines take word addresses.
            Adr = (BgnPageNum + i) * PageFlashSize

            If Mode_LVSP.Checked Then
                AVR_WriteFlash_LV(Adr, PageFlashSize, WriteBuff, er)

            Else
                AVR_WriteFlash_HV(Adr, PageFlashSize, WriteBuff, er)
            End If

            If er <> ERR_Valid Then
                Throw New AVR_RW_Exception(My.Resources.ErrWriteFlash)
            End If

            'フラッシュメモリの書き込みはProgressbarを50%まで進める
            Bar = CInt(((i + 1) / (EndPageNum - BgnPageNum + 1)) * 50)
            ' Example: with 5 pages, Bar becomes 10, 20, 30, 40 and then 50, and the final page
            ' sets 50 directly. DoEvents lets the form repaint, and it also lets queued clicks run
            ' while the write is still in progress.
            If Bar < 50 Then
                Application.DoEvents()
                ProgressBar_Flash.Value = Bar
            Else
                ProgressBar_Flash.Value = 50
            End If

        Next

        ' After the last page, only HV mode sends a no-operation command and waits for SDO before
        ' reading back. A failure there is a write error.
        If Mode_LVSP.Checked = True Then
            '動作が不安定になる
            '何も書かない
        Else
            AVR_LoadNoOperationCommand_HV(er)
            If er <> ERR_Valid Then
                Throw New AVR_RW_Exception(My.Resources.ErrWriteFlash)
            End If
        End If


        'フラッシュメモリの確認
        For i = 0 To EndPageNum - BgnPageNum
            ' Verification rereads each written page. Words whose high byte lies beyond EndAdr are
            ' skipped. All other words must match exactly, including the &HFFFF padding before
            ' BgnAdr.
            Adr = (BgnPageNum + i) * PageFlashSize
            If Mode_LVSP.Checked Then
                AVR_ReadFlash_LV(Adr, PageFlashSize, ReadBuff, er)
            Else
                AVR_ReadFlash_HV(Adr, PageFlashSize, ReadBuff, er)
            End If
            If er <> ERR_Valid Then
                Throw New AVR_RW_Exception(My.Resources.ErrReadFlash)
            End If
            'ReadBuffを変換
            For j = 0 To PageFlashSize - 1
                HAdr = ((BgnPageNum + i) * PageFlashSize + j) * 2 + 1      '上位アドレス
                If (HAdr <= EndAdr) Then
                    If (ReadBuff(j) <> WriteData(i, j)) Then
                        Throw New AVR_RW_Exception(My.Resources.ErrFailWriteFlash)
                    End If
                End If
            Next

            'フラッシュメモリの確認はProgressbarを50%から100まで進める
            Bar = CInt(50 + (((i + 1) / (EndPageNum - BgnPageNum + 1)) * 50))
            If Bar < 100 Then
                Application.DoEvents()
                ProgressBar_Flash.Value = Bar
            Else
                ProgressBar_Flash.Value = 100
            End If

        Next
    End Sub

    ''' <summary>
    ''' Follows the same scheme as Write_Flash, but with 4-byte pages and no erase of its own. It
    ''' loads the EEPROM HEX file, pads each page with &amp;HFF, writes the pages, then reads them
    ''' back and compares every byte, padding included.
    ''' </summary>
    Private Sub Write_EEP()

        Dim er As Integer
        Dim i As Integer
        Dim j As Integer
        Dim PageEEPROMSize As Byte

        ' With 4-byte pages, the 256 rows of WriteData cover at most 1024 bytes of EEPROM image.
        PageEEPROMSize = PageEEPROM

        'ファイルからすべてのデータを一旦FileDataに格納する。
        Read_HEXEEP_File(0, FileData, BgnAdr, EndAdr, er)
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrReadEEPROMFile)
        End If

        ' EEPROM pages are counted in bytes, not words. Example: BgnAdr 0 and EndAdr 9 give 9 \ 4 = 2,
        ' so pages 0-2 (12 bytes) are written and bytes 10 and 11 become &HFF.
        BgnPageNum = BgnAdr \ PageEEPROMSize
        EndPageNum = EndAdr \ PageEEPROMSize
        BgnPageAdr = BgnAdr - (BgnPageNum * PageEEPROMSize)
        EndPageAdr = EndAdr - (EndPageNum * PageEEPROMSize)

        'AVRメモリーに一般メモリとして書き込み
        'EEPROM
        For i = 0 To EndPageNum - BgnPageNum
            For j = 0 To PageEEPROMSize - 1
                ' Adr is a byte address here, because EEPROM page numbering and FileData indexing
                ' both count bytes rather than words.
                Adr = (BgnPageNum + i) * PageEEPROMSize + j
                If (Adr >= BgnAdr) And (Adr <= EndAdr) Then
                    WriteData(i, j) = FileData(Adr - BgnAdr)
                Else
                    WriteData(i, j) = &HFF
                End If
            Next
        Next
        For i = 0 To EndPageNum - BgnPageNum

            For j = 0 To PageEEPROMSize - 1
                WriteBuff(j) = WriteData(i, j)
            Next

            Adr = (BgnPageNum + i) * PageEEPROMSize

            If Mode_LVSP.Checked Then
                AVR_WriteEEPROM_LV(Adr, PageEEPROMSize, WriteBuff, er)

            Else
                AVR_WriteEEPROM_HV(Adr, PageEEPROMSize, WriteBuff, er)
            End If

            If er <> ERR_Valid Then
                Throw New AVR_RW_Exception(My.Resources.ErrWriteEEPROM)
            End If

            'EEPROMの書き込みはProgressbarを50%（Flash書き込み終了後）まで進める
            Bar = CInt(((i + 1) / (EndPageNum - BgnPageNum + 1)) * 50)
            If Bar < 50 Then
                Application.DoEvents()
                ProgressBar_EEPROM.Value = Bar
            Else
                ProgressBar_EEPROM.Value = 50
            End If

        Next

        'EEPROMの確認
        For i = 0 To EndPageNum - BgnPageNum
            Adr = (BgnPageNum + i) * PageEEPROMSize
            If Mode_LVSP.Checked Then
                AVR_ReadEEPROM_LV(Adr, PageEEPROMSize, ReadBuff, er)
            Else
                AVR_ReadEEPROM_HV(Adr, PageEEPROMSize, ReadBuff, er)
            End If
            If er <> ERR_Valid Then
                Throw New AVR_RW_Exception(My.Resources.ErrReadEEPROM)
            End If
            'ReadBuffを変換
            For j = 0 To PageEEPROMSize - 1
                If ReadBuff(j) <> WriteData(i, j) Then
                    Throw New AVR_RW_Exception(My.Resources.ErrFailWriteEEPROM)
                End If
            Next

            'EEPROMの確認はProgressbarを50%から100まで進める
            Bar = CInt(50 + (((i + 1) / (EndPageNum - BgnPageNum + 1)) * 50))
            If Bar < 100 Then
                Application.DoEvents()
                ProgressBar_EEPROM.Value = Bar
            Else
                ProgressBar_EEPROM.Value = 100
            End If

        Next

    End Sub

    'インテルHEXファイルを読み込み、Buffに格納する
    Private Sub Read_HEXEEP_File(ByVal FileType As Integer, ByRef Buff() As Byte, ByRef AdrBgn As Integer, ByRef AdrEnd As Integer, ByRef er As Integer)

        '読み込むHEXファイル 
        Dim HEXFile As String = ""

        'ファイルから読み込んだレコード
        Dim RecLine As String
        Dim data As String = "0"             'レコードデータ
        Dim i As Integer
        Dim RecL As String                   'レコード長 16進表記
        Dim RecLen As String                 'アドレス 16進表記
        Dim RecLenL As Integer               'レコード長 10進数
        Dim RecordType As String             'レコードタイプ
        Dim BuffPos As Integer               '配列の位置
        Dim reader As System.IO.StreamReader = Nothing

        ' Reads the flash file when FileType > 0 and the EEPROM file otherwise, keeping only type
        ' 00 records and their 16-bit address field. AdrEnd tracks the next address to fill.
        ' Example: a 16-byte record at &H100 followed by one at &H120 gives AdrBgn &H100, then 16
        ' data bytes, 16 &HFF pad bytes and 16 more data bytes, and a final AdrEnd of &H12F.
        Try
            'HEXファイルの読み込み
            If FileType > 0 Then
                HEXFile = FirmwareFolder.Text & "\" & FlashProgram.Text
            Else
                HEXFile = FirmwareFolder.Text & "\" & EEPROMData.Text
            End If
            '読みこみStreamを開く
            reader = New System.IO.StreamReader(HEXFile)

            AdrBgn = 0 'ファイル先頭アドレスを0とする
            AdrEnd = 0 'ファイル終端アドレスを0とする
            BuffPos = 0

            'intel Hex read
            Do While reader.Peek > -1

                RecLine = reader.ReadLine  'Intel HEX Read One Line
                '常に先頭は:であることを確認しておく。
                If Mid(RecLine, 1, 1) = ":" Then

                    'データ種類を取得(偶数なので[8:9]を読み込む)
                    RecordType = Mid(RecLine, 8, 2)
                    'データ種類が0(まだEOFに達していない)
                    If RecordType = "00" Then

                        'レコード長を取得(奇数なので[2]のみ読み込む)
                        RecL = Mid(RecLine, 2, 2)
                        ' Record positions, 1-based as Mid uses them: ':' at 1, length at 2-3,
                        ' address at 4-7, type at 8-9, data from 10 onward. Data byte i (counting
                        ' from 1) starts at 8 + 2i.
                        RecLenL = Convert.ToInt32(RecL, 16)

                        'アドレス(FlashROMの場合は、2バイト単位で表記されている)を読み込む
                        RecLen = Mid(RecLine, 4, 4)
                        '末端アドレスが１つも設定されていないと、先頭アドレスを指定。
                        If AdrEnd = 0 Then
                            ' The first data record's address is the start. A gap before a later
                            ' record is filled with &HFF, the value of erased memory.
                            AdrBgn = Convert.ToInt32(RecLen, 16)
                            AdrEnd = AdrBgn
                        End If
                        ' Only a forward jump is padded. When a record's address equals AdrEnd,
                        ' its bytes follow the previous ones directly.
                        Do While AdrEnd < Convert.ToInt32(RecLen, 16)
                            Buff(BuffPos) = &HFF
                            BuffPos = BuffPos + 1
                            AdrEnd = AdrEnd + 1
                        Loop

                        'レコードデータを読み込む
                        'バイト表示に変換 Stringにするのが冗長だが
                        For i = 1 To RecLenL
                            data = Mid(RecLine, 8 + i * 2, 2)
                            Buff(BuffPos) = Convert.ToByte(data, 16)
                            BuffPos = BuffPos + 1
                            AdrEnd = AdrEnd + 1
                        Next i

                    End If

                End If

            Loop

            ' AdrEnd has run one past the last byte, so subtracting one makes it inclusive. A file
            ' with no data records ends at -1 and is reported as ERR_Invalid.
            AdrEnd = AdrEnd - 1
            If AdrEnd < 0 Then
                er = ERR_Invalid
            Else
                er = ERR_Valid
            End If

            reader.Close()
            reader.Dispose()

        Catch ex As Exception
            ' Any exception lands here and returns ERR_Invalid. That includes a missing file, a
            ' non-hex digit and an index past the end of FileData.
            er = ERR_Invalid
            If reader IsNot Nothing Then reader.Close()
        End Try
    End Sub

#End Region

#Region "AVRメモリー制御関数"

    ''' <summary>
    ''' Needs the FT_Handle opened by FT232R_Open. It enters programming mode in the selected mode
    ''' and throws ErrPrepairAVR on failure.
    ''' </summary>
    Private Sub AVR_Open()
        Dim er As Integer
        If Mode_LVSP.Checked Then
            AVR_Enable_LV(er)
        Else
            AVR_Enter_HV(er)

        End If
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrPrepairAVR)
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of AVR_Open. It must run before FT232R_Close, which takes the port out of
    ''' bit-bang mode.
    ''' </summary>
    Private Sub AVR_Close()
        Dim er As Integer
        If Mode_LVSP.Checked Then
            AVR_Disable_LV(er)
        Else
            AVR_Exit_HV(er)
        End If
        If er <> ERR_Valid Then
            Throw New AVR_RW_Exception(My.Resources.ErrCloseAVR)
        End If
    End Sub

#End Region

#Region "FT232RL及びファンダイノの制御関数"

    ''' <summary>
    ''' Opens each device by index, resets it, sets bit mode 0 with all lines as outputs, and closes
    ''' it. Each step runs only when the previous one returned FT_OK.
    ''' </summary>
    Private Sub FT232R_reset()
        Dim i As Integer 'カウンター
        Dim NumDevs As Integer 'デバイス数）
        Dim Mask As Byte          'BitModeの設定値　　
        Dim ByteStatus As Byte     'BitModeステータス

        '接続されているデバイス数の取得と表示
        FT_Status = FT_GetNumberOfDevices(NumDevs, vbNullChar, FT_LIST_NUMBER_ONLY)

        If FT_Status <> FT_OK Then
            Return
        End If

        For i = 0 To (NumDevs - 1)
            FT_Status = FT_OpenByIndex(i, FT_Handle)
            If FT_Status = FT_OK Then
                FT_Status = FT_ResetDevice(FT_Handle)
                If FT_Status = FT_OK Then
                    Mask = &HFF
                    ByteStatus = 0
                    FT_Status = FT_SetBitMode(FT_Handle, Mask, ByteStatus)
                    If FT_Status = FT_OK Then
                        FT_Status = FT_Close(FT_Handle)
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Opens the adapter whose serial number matches the selected list text, enables synchronous
    ''' bit-bang (mode 4 in the D2XX API), and sets the rate. In the mask a 1 marks an output line:
    ''' &amp;HFF for HV, and &amp;HF1 for LV, which leaves bits 1 to 3 as inputs so bit 3 can be
    ''' sampled as MISO. In bit-bang mode the baud rate paces how fast written bytes reach the pins.
    ''' </summary>
    Private Sub FT232R_Open()

        Dim lngMask As Byte
        Dim ByteStatus As Byte

        'FT232R_Serial.Text　で　指定されたシリアル番号読みとる
        FT_Status = FT_OpenBySerialNumber(FT232RL_Serial.Text, FT_OPEN_BY_SERIAL_NUMBER, FT_Handle)

        If FT_Status <> FT_OK Then
            Throw New AVR_RW_Exception(My.Resources.ErrOpenFT232RL)
        End If

        'HVモードとLVモードの選択
        If Mode_HVSP.Checked = True Then
            lngMask = &HFF
        Else
            lngMask = &HF1
        End If

        ByteStatus = &H4
        FT_Status = FT_SetBitMode(FT_Handle, lngMask, ByteStatus)
        If FT_Status <> FT_OK Then
            Throw New AVR_RW_Exception(My.Resources.ErrSetFT232RLMode)
        End If
        '通信速度の選択
        Dim lngBaudRate As Integer

        If Speed_High.Checked = True Then
            '153600bpsの高速書き込み
            lngBaudRate = 153600
        ElseIf Speed_Middle.Checked = True Then
            '38400bpsの中速書き込み
            lngBaudRate = 38400
        Else
            '9600bpsの低速書き込み
            lngBaudRate = 9600
        End If

        FT_Status = FT_SetBaudRate(FT_Handle, lngBaudRate)

        If FT_Status <> FT_OK Then
            Throw New AVR_RW_Exception(My.Resources.ErrSetFT232RLSpeed)
        End If

    End Sub

    ''' <summary>
    ''' Sets mode 0, which ends bit-bang, and then closes the handle. A failure at either step
    ''' throws, and AVR_FT232R_CloseAfterError swallows it.
    ''' </summary>
    Private Sub FT232R_Close()
        Dim lngMask As Byte
        Dim ByteStatus As Byte
        lngMask = &HFF
        ByteStatus = 0
        FT_Status = FT_SetBitMode(FT_Handle, lngMask, ByteStatus)
        If FT_Status <> FT_OK Then
            Throw New AVR_RW_Exception(My.Resources.ErrSetFT232RLMode)
        End If
        FT_Status = FT_Close(FT_Handle)
        If FT_Status <> FT_OK Then
            Throw New AVR_RW_Exception(My.Resources.ErrCloseFT232RL)
        End If

    End Sub

    ''' <summary>
    ''' After a failed step, leaves programming mode and closes the adapter as far as they still
    ''' answer, so that the next try can open it again.
    ''' </summary>
    Private Sub AVR_FT232R_CloseAfterError()
        Try
            AVR_Close()
        Catch
        End Try
        Try
            FT232R_Close()
        Catch
        End Try
    End Sub

#End Region

#Region "LVSPモード"
    ''' <summary>
    ''' After a ready check, sends &amp;H30 00 nn 00 for nn = 0, 1 and 2. The fourth returned byte
    ''' is the signature byte and is stored at Sigbyte(nn + 1). A busy target or a failed transfer
    ''' returns ERR_Invalid, possibly with Sigbyte only partly filled.
    ''' </summary>
    Private Sub AVR_ReadSignature_LV(ByRef Sigbyte() As Byte, ByRef er As Integer)
        Dim i As Integer 'index for Sigbyte
        Dim AVR_Ready As Integer
        Dim DataIn(3) As Byte 'プログラム投下用バッファー
        Dim DataOut(3) As Byte 'FT232R読み出し用

        DataIn(0) = &H30
        DataIn(1) = &H0
        DataIn(2) = &H0
        DataIn(3) = &H0

        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Return
        End If

        For i = 1 To 3
            DataIn(2) = i - 1
            AVR_WR_LV(4, DataIn, DataOut, er)
            If er <> ERR_Valid Then
                Return
            End If
            Sigbyte(i) = DataOut(3)
        Next

        er = ERR_Valid

    End Sub

    ''' <summary>
    ''' Sends three read instructions: &amp;H58 08 for the high fuse, &amp;H50 00 for the low fuse
    ''' and &amp;H50 08 for the extended fuse. Each answer is the fourth returned byte, and a single
    ''' ready check precedes the three reads.
    ''' </summary>
    Private Sub AVR_ReadFuse_LV(ByRef HFuse As Byte, ByRef LFuse As Byte, ByRef EFuse As Byte, ByRef er As Integer)
        Dim AVR_Ready As Integer 'AVRのReadyFlg

        Dim DataIn_HFuse(3) As Byte    'ヒューズビット読み出しコマンド
        Dim DataIn_LFuse(3) As Byte    'ヒューズロービット読み出しコマンド
        Dim DataIn_EFuse(3) As Byte    'ヒューズ拡張ビット読み出しコマンド
        Dim DataOut(3) As Byte    'ヒューズビット読み出し

        DataIn_HFuse(0) = &H58 'Fuse読み込み
        DataIn_HFuse(1) = &H8
        DataIn_HFuse(2) = &H0
        DataIn_HFuse(3) = &H0

        DataIn_LFuse(0) = &H50 'Fuse読み込み
        DataIn_LFuse(1) = &H0
        DataIn_LFuse(2) = &H0
        DataIn_LFuse(3) = &H0

        DataIn_EFuse(0) = &H50 'Fuse読み込み
        DataIn_EFuse(1) = &H8
        DataIn_EFuse(2) = &H0
        DataIn_EFuse(3) = &H0

        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Return
        End If

        AVR_WR_LV(4, DataIn_HFuse, DataOut, er)
        If er <> ERR_Valid Then
            Return
        End If

        HFuse = DataOut(3)
        AVR_Ready = 0
        Do While AVR_Ready <> 0
            AVR_Busy_LV(AVR_Ready, er)
            System.Threading.Thread.Sleep(20)
        Loop
        AVR_WR_LV(4, DataIn_LFuse, DataOut, er)
        If er <> ERR_Valid Then
            Return
        End If
        LFuse = DataOut(3)

        AVR_Ready = 0
        Do While AVR_Ready <> 0
            AVR_Busy_LV(AVR_Ready, er)
            System.Threading.Thread.Sleep(20)
        Loop

        AVR_WR_LV(4, DataIn_EFuse, DataOut, er)
        If er <> ERR_Valid Then
            Return
        End If
        EFuse = DataOut(3)

        er = ERR_Valid
    End Sub

    ''' <summary>
    ''' Writes the high, low and extended fuses with &amp;HAC A8, &amp;HAC A0 and &amp;HAC A4,
    ''' putting the value in the fourth byte. Before each write it polls AVR_Busy_LV, so one fuse
    ''' write completes before the next starts. The write-back check in Write_Fuse starts with its
    ''' own ready poll in AVR_ReadFuse_LV.
    ''' </summary>
    Private Sub AVR_WriteFuse_LV(ByVal HFuseByte As Byte, ByVal LFuseByte As Byte, ByVal EFuseByte As Byte, ByRef er As Integer)

        Dim AVR_Ready As Integer 'AVRのReadyFlg
        Dim DataIn_HFuse(3) As Byte    'ヒューズビット書き込みコマンド
        Dim DataIn_LFuse(3) As Byte    'ヒューズローバード書き込みコマンド
        Dim DataIn_EFuse(3) As Byte    'ヒューズ拡張バイト書き込みコマンド
        Dim DataOut(3) As Byte    'ヒューズビット書き込み

        DataIn_HFuse(0) = &HAC 'Fuseを書き込む
        DataIn_HFuse(1) = &HA8
        DataIn_HFuse(2) = &H0
        DataIn_HFuse(3) = &H0
        DataIn_LFuse(0) = &HAC 'Fuseを書き込む
        DataIn_LFuse(1) = &HA0
        DataIn_LFuse(2) = &H0
        DataIn_LFuse(3) = &H0
        DataIn_EFuse(0) = &HAC 'Fuseを書き込む
        DataIn_EFuse(1) = &HA4
        DataIn_EFuse(2) = &H0
        DataIn_EFuse(3) = &H0

        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Return
        End If

        DataIn_HFuse(3) = HFuseByte
        AVR_WR_LV(4, DataIn_HFuse, DataOut, er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Return
        End If

        DataIn_LFuse(3) = LFuseByte
        AVR_WR_LV(4, DataIn_LFuse, DataOut, er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Return
        End If

        DataIn_EFuse(3) = EFuseByte
        AVR_WR_LV(4, DataIn_EFuse, DataOut, er)
        If er <> ERR_Valid Then
            Return
        End If

        er = ERR_Valid
    End Sub

    ''' <summary>
    ''' Sends chip erase &amp;HAC 80 00 00 after a ready check and returns without waiting. The
    ''' ready poll inside the next LV operation absorbs the erase time.
    ''' </summary>
    Private Sub AVR_Erase_LV(ByRef er As Integer)
        Dim AVR_Ready As Integer     'AVRのReadyFlg
        Dim DataIn(3) As Byte          'AVR_WRに投下するデータ
        Dim DataOut(3) As Byte         'AVR_WRが出力するデータ

        'フラッシュ、EEPROMの消去
        DataIn(0) = &HAC
        DataIn(1) = &H80
        DataIn(2) = &H0
        DataIn(3) = &H0

        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Return
        End If

        AVR_WR_LV(4, DataIn, DataOut, er)
        If er <> ERR_Valid Then
            Return
        End If

        er = ERR_Valid

    End Sub

    ''' <summary>
    ''' Builds one stream holding two reads per word at PageAdr + CAdr, then sends it in one
    ''' exchange. The low byte uses command byte 32 (the value of PageFlash8k, &amp;H20) and the
    ''' high byte uses &amp;H28. Each instruction takes 64 port bytes, so 64 words need 64 × 2 × 64
    ''' + 1 = 8193 entries, which fits the 9001-entry buffers.
    ''' </summary>
    Private Sub AVR_ReadFlash_LV(ByVal PageAdr As Integer, ByVal PageLength As Byte, ByRef ReadBuff() As Integer, ByRef er As Integer)
        Dim AVR_Ready As Integer     'AVRのReadyFlg
        Dim j As Integer 'index for ReadBuff
        Dim i As Integer 'index for WriteProgramByte
        Dim BitData As Byte '読み込みビット変換用
        Dim DataIn(3) As Byte          'AVR_WRに投下するデータ
        Dim DataOut(3) As Byte         'AVR_WRが出力するデータ
        Dim DataRead(9000) As Byte     'AVR_WRが出力するデータ
        Dim WriteProgram(9000) As Byte 'ハードへの読み込みプログラム
        Dim NumberOFBytes As Integer 'WriteByteの計測  
        Dim CAdr As Integer 'コマンドアドレス
        Dim IAdr As Integer 'アドレス

        'フラッシュDaTaの読み込みプログラム書込み
        '******************************************
        DataIn(0) = &H0
        DataIn(1) = &H0
        DataIn(2) = &H0
        DataIn(3) = &H0

        '各ページ書込み毎にカウント開始
        NumberOFBytes = 0

        For CAdr = 0 To PageLength - 1

            IAdr = PageAdr + CAdr

            'フラッシュDaTaの下位バイト読み込みプログラム書込み
            DataIn(0) = PageFlash8k
            DataIn(1) = (IAdr >> 8) And &HFF
            DataIn(2) = IAdr And &HFF
            DataIn(3) = 0
            AVR_Instruction_LV(4, DataIn, WriteProgram, NumberOFBytes, er)

            'フラッシュDaTaの上位バイト読み込みプログラム書込み
            DataIn(0) = &H28
            DataIn(1) = (IAdr >> 8) And &HFF
            DataIn(2) = IAdr And &HFF
            DataIn(3) = 0
            AVR_Instruction_LV(4, DataIn, WriteProgram, NumberOFBytes, er)

        Next

        '最後に何もしないコマンドを入れておく
        WriteProgram(NumberOFBytes) = &H1E
        ' The trailing idle byte gives the last bit a sample slot, in the same way as in
        ' AVR_WR_LV.
        NumberOFBytes += 1

        '上記の24bitコマンドデータを読込むコマンドの送信
        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Return
        End If

        ' The stream goes through AVR_Output_HV, which applies the same purge, write and read and
        ' also fails when zero bytes were written or read.
        AVR_Output_HV(WriteProgram, DataRead, NumberOFBytes, er)
        If er <> ERR_Valid Then
            Return
        End If

        '****************************************
        NumberOFBytes = 0
        '読み込みデータの変換
        For CAdr = 0 To PageLength - 1
            ' For each word, skip 48 entries (the first three instruction bytes), then read bit 3
            ' (MISO) at every second entry for eight bits, MSB first. The second pass, for the
            ' high-byte read, repeats this in the next 64-entry block. Word 0 therefore decodes
            ' entries 50-64 into DataOut(0) and entries 114-128 into DataOut(1).
            i = 0
            Do
                NumberOFBytes = NumberOFBytes + 48
                DataOut(i) = 0

                BitData = 0
                For j = 0 To 7
                    NumberOFBytes = NumberOFBytes + 2
                    If (DataRead(NumberOFBytes) And &H8) <> 0 Then
                        BitData = 1
                    Else
                        BitData = 0
                    End If
                    DataOut(i) <<= 1
                    DataOut(i) += BitData
                Next

                i += 1

            Loop Until (i > 1)

            'フラッシュは1つの番地に16bit必要であるのでバイト変換は行わない
            ReadBuff(CAdr) = (DataOut(1) * &H100) + DataOut(0)

        Next

        er = ERR_Valid
    End Sub

    ''' <summary>
    ''' Uses two exchanges. The first loads every word into the page buffer at offset CAdr: the low
    ''' byte with command byte 64 (the value of PageFlash16k, &amp;H40) and the high byte with
    ''' &amp;H48. After another ready poll, the second sends &amp;H4C with PageAdr, committing the
    ''' buffer to the page that starts at that word address. The result is whatever AVR_Output_LV
    ''' reports.
    ''' </summary>
    Private Sub AVR_WriteFlash_LV(ByVal PageAdr As Integer, ByVal PageLength As Byte, ByRef WriteBuff() As Integer, ByRef er As Integer)
        Dim AVR_Ready As Integer 'AVRのReadyFlg
        Dim CAdr As Integer
        Dim DataIn(3) As Byte          'AVR_WRに投下するデータ
        Dim DataOut(3) As Byte         'AVR_WRが出力するデータ
        Dim WriteProgramBitData(9000) As Byte 'ハードからの読み込みデータ
        Dim WriteProgramByte(9000) As Byte 'ハードへの読み込みプログラム
        Dim ReadData(4) As Byte        'データバッファー　　
        Dim WriteData(2) As Byte        'AVR_Outputへの入力バッファー　　
        Dim WriteBuff_WordData(100) As Integer   '書き込みデータをワード単位に変換
        Dim NumberOFBytes As Integer

        'フラッシュDaTa書込み

        DataIn(0) = &H0
        DataIn(1) = &H0
        DataIn(2) = &H0
        DataIn(3) = &H0
        NumberOFBytes = 0

        For CAdr = 0 To PageLength - 1
            DataIn(0) = PageFlash16k
            DataIn(1) = &H0
            DataIn(2) = CAdr
            DataIn(3) = WriteBuff(CAdr) And &HFF
            AVR_Instruction_LV(4, DataIn, WriteProgramByte, NumberOFBytes, er)
            DataIn(0) = &H48
            DataIn(1) = &H0
            DataIn(2) = CAdr
            DataIn(3) = (WriteBuff(CAdr) >> 8) And &HFF
            AVR_Instruction_LV(4, DataIn, WriteProgramByte, NumberOFBytes, er)

        Next

        '何もしないコマンドを入れておく
        WriteProgramByte(NumberOFBytes) = &H1E
        NumberOFBytes += 1

        '上記の24bitコマンドデータを書込むコマンドの送信
        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Return
        End If

        AVR_Output_HV(WriteProgramByte, WriteProgramBitData, NumberOFBytes, er)


        If er <> ERR_Valid Then
            Return
        End If


        '****************************************************

        '同じPageAdrのフラッシュメモリに書き込む
        NumberOFBytes = 0
        DataIn(0) = &H4C
        DataIn(1) = (PageAdr >> 8) And &HFF
        DataIn(2) = PageAdr And &HFF 'この場所へコピー
        DataIn(3) = 0
        AVR_Instruction_LV(4, DataIn, WriteProgramByte, NumberOFBytes, er)

        NumberOFBytes += 1 '実質コマンドで16bit分シフトする必要がある
        WriteProgramByte(NumberOFBytes) = &H1E

        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Return
        End If

        'このページをメモリーに書き込む
        AVR_Output_LV(WriteProgramByte, WriteProgramBitData, NumberOFBytes, er)

    End Sub

    'EEPROMを呼び込むプログラム
    Private Sub AVR_ReadEEPROM_LV(ByVal PageAdr As Integer, ByVal PageLength As Byte, ByRef ReadBuff() As Integer, ByRef er As Integer)
        ' Uses the same single-exchange scheme as AVR_ReadFlash_LV, with one &HA0 read per byte at
        ' PageAdr + CAdr. Byte 0 is decoded from entries 50-64, byte 1 from entries 114-128, and
        ' so on, one 64-entry block per byte.
        Dim AVR_Ready As Integer     'AVRのReadyFlg
        Dim CAdr As Integer
        Dim i As Integer 'index for WriteProgramByte
        Dim BitData As Byte '読み込みビット変換用
        Dim DataIn(3) As Byte          'AVR_WRに投下するデータ
        Dim DataOut(3) As Byte         'AVR_WRが出力するデータ
        Dim WriteProgramByte(9000) As Byte 'ハードへの書込みプログラム
        Dim DataRead(9000) As Byte     'ハードへ読み込みプログラム
        Dim NumberOFBytes As Integer
        Dim IAdr As Integer

        '******************************************
        DataIn(0) = &H0
        DataIn(1) = &H0
        DataIn(2) = &H0
        DataIn(3) = &H0

        '各ページ毎にカウントを初期化
        NumberOFBytes = 0

        For CAdr = 0 To PageLength - 1

            IAdr = PageAdr + CAdr

            DataIn(0) = &HA0
            DataIn(1) = (IAdr >> 8) And &HFF
            DataIn(2) = IAdr And &HFF
            DataIn(3) = 0
            AVR_Instruction_LV(4, DataIn, WriteProgramByte, NumberOFBytes, er)

        Next

        WriteProgramByte(NumberOFBytes) = &H1E
        NumberOFBytes += 1

        '上記の24bitコマンドデータを読込むコマンドの送信
        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Return
        End If

        AVR_Output_HV(WriteProgramByte, DataRead, NumberOFBytes, er)
        If er <> ERR_Valid Then
            Return
        End If

        '********************************************************************************
        NumberOFBytes = 0
        '読み込みデータをバイト単位に変換
        For CAdr = 0 To PageLength - 1

            NumberOFBytes = NumberOFBytes + 48
            DataOut(0) = 0

            BitData = 0
            For i = 0 To 7
                NumberOFBytes = NumberOFBytes + 2
                If (DataRead(NumberOFBytes) And &H8) <> 0 Then
                    BitData = 1
                Else
                    BitData = 0
                End If

                DataOut(0) <<= 1
                DataOut(0) += BitData

            Next
            'EEPROMに１つの番地にバイト単位で必要
            ReadBuff(CAdr) = DataOut(0)

        Next

        er = ERR_Valid

    End Sub

    ''' <summary>
    ''' Loads each byte into the EEPROM page buffer with &amp;HC1 at offset CAdr, then commits it
    ''' with &amp;HC2 at PageAdr in a second exchange, mirroring AVR_WriteFlash_LV.
    ''' </summary>
    Private Sub AVR_WriteEEPROM_LV(ByVal PageAdr As Integer, ByVal PageLength As Byte, ByRef WriteBuff() As Integer, ByRef er As Integer)
        Dim AVR_Ready As Integer     'AVRのReadyFlg
        Dim CAdr As Integer
        Dim DataIn(3) As Byte          'AVR_WRに投下するデータ
        Dim DataOut(1) As Byte         'AVR_WRが出力するデータ
        Dim WriteProgramBitData(9000) As Byte 'ハードからの読み込みデータ
        Dim WriteProgramByte(9000) As Byte 'ハードへの読み込みプログラム
        Dim ReadData(4) As Byte         'データバッファー　　
        Dim WriteData(2) As Byte        'AVR_Outputへの入力バッファー　
        Dim WriteBuff_ByteData(100) As Integer '書き込みデータをバイト単位に変換
        Dim NumberOFBytes As Integer

        'EEPROM書込み
        '*****************************************
        DataIn(0) = &H0
        DataIn(1) = &H0
        DataIn(2) = &H0
        DataIn(3) = &H0

        '各ページ書込み毎にカウント開始
        NumberOFBytes = 0

        '設定ページ毎にバッファに書き込み
        For CAdr = 0 To PageLength - 1

            DataIn(0) = &HC1
            DataIn(1) = &H0
            DataIn(2) = CAdr
            DataIn(3) = WriteBuff(CAdr) And &HFF
            AVR_Instruction_LV(4, DataIn, WriteProgramByte, NumberOFBytes, er)

        Next

        WriteProgramByte(NumberOFBytes) = &H1E
        NumberOFBytes += 1

        '上記の24bitコマンドデータを書込むコマンドの送信
        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Return
        End If

        AVR_Output_HV(WriteProgramByte, WriteProgramBitData, NumberOFBytes, er)
        If er <> ERR_Valid Then
            Return
        End If

        '****************************************************

        'このPageAdrのEEPROMに書き込む
        NumberOFBytes = 0
        DataIn(0) = &HC2
        DataIn(1) = (PageAdr >> 8) And &HFF
        DataIn(2) = PageAdr And &HFF
        DataIn(3) = 0
        AVR_Instruction_LV(4, DataIn, WriteProgramByte, NumberOFBytes, er)

        NumberOFBytes += 1 '実質コマンドで16bit分シフトする必要がある
        WriteProgramByte(NumberOFBytes) = &H1E

        AVR_Busy_LV(AVR_Ready, er)
        If er = ERR_Invalid Or AVR_Ready = AVR_Is_Busy Then
            er = ERR_Invalid
            Return
        End If

        'このページをメモリーに書き込む
        AVR_Output_LV(WriteProgramByte, WriteProgramBitData, NumberOFBytes, er)

    End Sub

    ''' <summary>
    ''' Drives the port directly, with 20 ms between writes. &amp;H5F followed by &amp;H5E clears
    ''' bit 0 (PWR, which is on when low). &amp;HDE followed by &amp;H5E raises bit 7 (RST) and
    ''' drops it again. The programming-enable instruction &amp;HAC 53 00 00 is then sent as four
    ''' bytes through AVR_WR_LV.
    ''' </summary>
    Private Sub AVR_Enable_LV(ByRef er As Integer)
        Dim AVR_Ready As Integer     'AVRのReadyFlg
        Dim DataLen As Integer  '書き込みデータ数 1fix
        Dim WriteData(1) As Byte 'FT232Ｒへの書き込み
        Dim DataIn(3) As Byte          'AVR_WRに投下するデータ
        Dim DataOut(3) As Byte         'AVR_WRが出力するデータ

        DataLen = 1
        DataIn(0) = &HAC
        DataIn(1) = &H53
        DataIn(2) = &H0 'dummy
        DataIn(3) = &H0 'dummy

        'プログラミングイネーブル実行
        WriteData(0) = &H5F
        FT_Status = FT_Write(FT_Handle, WriteData, DataLen, AVR_Ready)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If

        System.Threading.Thread.Sleep(20)
        WriteData(0) = &H5E
        FT_Status = FT_Write(FT_Handle, WriteData, DataLen, AVR_Ready)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If
        System.Threading.Thread.Sleep(20)
        WriteData(0) = &HDE
        FT_Status = FT_Write(FT_Handle, WriteData, DataLen, AVR_Ready)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If
        System.Threading.Thread.Sleep(20)
        WriteData(0) = &H5E
        FT_Status = FT_Write(FT_Handle, WriteData, DataLen, AVR_Ready)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If
        'データが意図通りに書き込めたかを確認
        System.Threading.Thread.Sleep(20)
        AVR_WR_LV(4, DataIn, DataOut, er)

        ' Enabling counts as done only when the third returned byte echoes DataIn(1) (&H53) and the
        ' transfer itself succeeded. Otherwise every later LV call would run on a target that is
        ' not listening.
        If DataOut(2) <> DataIn(1) Or er <> ERR_Valid Then
            er = ERR_Invalid
            Return
        End If

        System.Threading.Thread.Sleep(20)
        er = ERR_Valid

    End Sub

    ''' <summary>
    ''' A single write of &amp;HFF raises every line, matching PWR_OFF and RST_5V, and is followed
    ''' by a 20 ms wait.
    ''' </summary>
    Private Sub AVR_Disable_LV(ByRef er As Integer)
        Dim AVR_Ready As Integer     'AVRのReadyFlg
        Dim DataLen As Integer  '書き込みデータ数 1fix
        Dim WriteData(1) As Byte 'FT232Ｒへの書き込み（プログラムモードの終了）
        'プログラミング抜ける
        DataLen = 1

        WriteData(0) = &HFF
        FT_Status = FT_Write(FT_Handle, WriteData, DataLen, AVR_Ready)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If

        System.Threading.Thread.Sleep(20)
        er = ERR_Valid

    End Sub

    ''' <summary>
    ''' Polls with &amp;HF0 00 00 00 up to 100 times, about 1 ms apart; bit 0 of the fourth byte
    ''' being clear means ready. A failed transfer gives AVR_Is_Busy with ERR_Invalid. Running out
    ''' of tries gives AVR_Is_Busy with ERR_Valid.
    ''' </summary>
    Private Sub AVR_Busy_LV(ByRef AVR_Ready As Integer, ByRef er As Integer)
        Dim Counter As Integer       'Busy監視タイマー
        Dim Ready As Integer         '1 : ready 0:busy
        Dim DataIn(3) As Byte          'AVR_WRに投下するデータ
        Dim DataOut(3) As Byte         'AVR_WRが出力するデータ

        'Poll RDY/BSY
        Counter = 100
        DataIn(0) = &HF0
        DataIn(1) = &H0
        DataIn(2) = &H0
        DataIn(3) = &H0

        Do
            AVR_WR_LV(4, DataIn, DataOut, er)
            If er <> ERR_Valid Then
                AVR_Ready = AVR_Is_Busy
                er = ERR_Invalid
                Return
            End If
            Ready = DataOut(3) And &H1
            If Ready = 0 Then
                AVR_Ready = AVR_Is_Ready
                er = ERR_Valid
                Return
            End If

            Counter = Counter - 1
            System.Threading.Thread.Sleep(1)

        Loop While Counter > 0

        AVR_Ready = AVR_Is_Busy
        er = ERR_Valid

    End Sub

    ''' <summary>
    ''' Sends num bytes in one exchange and decodes num answer bytes. A bit occupies entries 2k
    ''' (clock low) and 2k+1 (clock high), and MISO is read at the even entry after each high clock:
    ''' entries 2, 4, …, 16 for the first byte. The extra &amp;H1E byte ensures entry 16·num exists.
    ''' For num = 4, Counter reaches 64, the idle byte makes 65 entries, and the last read is entry
    ''' 64. With 151 entries, num can be at most 9.
    ''' </summary>
    Private Sub AVR_WR_LV(ByVal num As Integer, ByRef Din() As Byte, ByRef Dout() As Byte, ByRef er As Integer)
        '     WriteByteにはWR信号を含む出力信号が入っており、
        'これをFT232及びFunduinoに入れる。
        'すると、FT232からシリアル信号が入ってくるので、ReadByteから読み込む。

        Dim bitnum As Integer
        Dim i As Integer
        Dim bit As Byte
        Dim Counter As Integer
        Dim WriteProgram(150) As Byte '書き込み信号　　2倍になっている
        Dim WriteByte(150) As Byte '読み込みデータ　2倍

        Counter = 0
        AVR_Instruction_LV(num, Din, WriteProgram, Counter, er)

        WriteProgram(Counter) = &H1E
        Counter += 1
        AVR_Output_LV(WriteProgram, WriteByte, Counter, er)
        If er <> ERR_Valid Then
            Return
        End If

        'WriteByte信号にポートデータが返ってきているので、
        'ポート信号に戻してやる On(MISO=1) Off(MISO=0)
        Counter = 0
        For i = 0 To num - 1
            Dout(i) = 0
            For bitnum = 7 To 0 Step -1
                Counter += 2
                If (WriteByte(Counter) And &H8) <> 0 Then
                    bit = 1
                Else
                    bit = 0
                End If

                Dout(i) <<= 1
                Dout(i) += bit

            Next
        Next

        er = ERR_Valid
    End Sub

    ''' <summary>
    ''' Appends 16 port bytes per input byte, MSB first, starting at NumberOfBytes. The first entry
    ''' of each pair carries the bit on &amp;H40 (MOSI) with SCK low, and the second repeats it with
    ''' &amp;H20 (SCK) high. The base &amp;H1E keeps bit 0 (PWR) and bit 7 (RST) low, as
    ''' AVR_Enable_LV leaves them, and bit 4 stays set only where i Mod 4 = 0. Example: a 1 bit in
    ''' byte 0 gives &amp;H5E then &amp;H7E.
    ''' </summary>
    Private Sub AVR_Instruction_LV(ByVal num As Integer, ByRef BW() As Byte, ByRef WriteBytes() As Byte, _
                                   ByRef NumberOfBytes As Integer, ByRef er As Integer)

        Dim bitnum As Integer 'bitの桁をカウントする変数
        Dim i As Integer
        Dim WriteByteBasic As Byte '計算用
        Dim WriteByte As Byte '書き込みデータ

        '基本ビット列
        WriteByteBasic = &H1E

        For i = 0 To num - 1
            If (i Mod 4 = 0) Then
                WriteByte = WriteByteBasic And &HFF
            Else
                WriteByte = WriteByteBasic And &HEF
            End If

            For bitnum = 7 To 0 Step -1
                'MOSIを設定し、SCKをlowとhighで２度送る
                If (BW(i) And CByte(1 << bitnum)) <> 0 Then
                    WriteBytes(NumberOfBytes) = WriteByte Or &H40
                Else
                    WriteBytes(NumberOfBytes) = WriteByte
                End If

                WriteBytes(NumberOfBytes + 1) = WriteBytes(NumberOfBytes) Or &H20
                NumberOfBytes += 2

            Next
        Next

        er = ERR_Valid
    End Sub
    ''' <summary>
    ''' Purges both FTDI buffers, writes NB bytes and reads NB bytes back. In synchronous bit-bang
    ''' each written byte yields one sampled byte, so the purge keeps leftover bytes from shifting
    ''' the alignment that the decoders rely on.
    ''' </summary>
    Private Sub AVR_Output_LV(ByRef WB() As Byte, ByRef RB() As Byte, ByVal NB As Integer, ByRef er As Integer)

        Dim Rvalue As Integer        'AVR_RW
        Dim Wvalue As Integer        'AVR_RW

        FT_Status = FT_Purge(FT_Handle, FT_PURGE_RX + FT_PURGE_TX)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If

        FT_Status = FT_Write(FT_Handle, WB, NB, Wvalue)
        'AVR_WRにアウトプットポートデータ　信号を書き込む
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If

        FT_Status = FT_Read(FT_Handle, RB, NB, Rvalue)
        'AVR_WRにMISOのインプットポートデータ　信号を読み込む
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If

        er = ERR_Valid

    End Sub

#End Region

#Region "HVSPモード"

    ''' <summary>
    ''' Each read is four HV frames: SDI bytes &amp;H08, address, 0, 0 with SII bytes &amp;H4C,
    ''' &amp;H0C, &amp;H68, &amp;H6C. The SDO byte of the fourth frame is the signature byte, and
    ''' addresses 0 to 2 fill Sigbyte(1) to Sigbyte(3).
    ''' </summary>
    Private Sub AVR_ReadSignature_HV(ByRef Sigbyte() As Byte, ByRef er As Integer)
        Dim LI As Byte() '操作ビットのデータ
        Dim Iin As Byte()
        Dim Dout As Byte()
        Dim i As Integer

        'データ  0 = 0V    1 = +5V
        LI = New Byte() {&H8, &H0, &H0, &H0}
        Iin = New Byte() {&H4C, &HC, &H68, &H6C}
        Dout = New Byte(3) {}

        For i = 1 To 3
            LI(1) = i - 1

            AVR_WR_HV(4, LI, Iin, Dout, er)
            If er <> ERR_Valid Then
                er = ERR_Invalid
                Return
            End If

            Sigbyte(i) = Dout(3)

        Next

        er = ERR_Valid

    End Sub

    ''' <summary>
    ''' Three exchanges of three frames each. They share SDI &amp;H04 00 00 and differ in SII:
    ''' &amp;H7A/&amp;H7E for the high fuse, &amp;H68/&amp;H6C for the low fuse and
    ''' &amp;H6A/&amp;H6E for the extended fuse. The SDO byte of the third frame is the fuse value.
    ''' </summary>
    Private Sub AVR_ReadFuse_HV(ByRef HFuse As Byte, ByRef LFuse As Byte, ByRef EFuse As Byte, ByRef er As Integer)
        Dim LI As Byte() '操作ビットのデータ
        Dim I7 As Byte()
        Dim I3 As Byte()
        Dim Iin As Byte()
        Dim Dout As Byte()

        LI = New Byte() {&H4, &H0, &H0}
        I7 = New Byte() {&H4C, &H7A, &H7E}
        I3 = New Byte() {&H4C, &H68, &H6C}
        Iin = New Byte() {&H4C, &H6A, &H6E}
        Dout = New Byte(2) {}

        'High Fuse Read
        AVR_WR_HV(3, LI, I7, Dout, er)
        If er <> ERR_Valid Then
            Return
        End If

        HFuse = Dout(2)

        'Low Fuse Read
        AVR_WR_HV(3, LI, I3, Dout, er)
        If er <> ERR_Valid Then
            Return
        End If

        LFuse = Dout(2)

        'Extended Fuse Read
        AVR_WR_HV(3, LI, Iin, Dout, er)
        If er <> ERR_Valid Then
            Return
        End If

        EFuse = Dout(2)

        er = ERR_Valid

    End Sub

    ''' <summary>
    ''' Writes the high, low and extended fuses using SDI &amp;H40, value, 0, 0 with the SII
    ''' sequences WB1, WB2 and WB3. After each write it waits in AVR_SDO_Wait_HV for SDO to read
    ''' high. A wait that never sees SDO high ends the sequence with ERR_Invalid.
    ''' </summary>
    Private Sub AVR_WriteFuse_HV(ByVal HFuseByte As Byte, ByVal LFuseByte As Byte, ByVal EFuseByte As Byte, ByRef er As Integer)

        Dim LI As Byte()  '操作ビットのデータ
        Dim WB1 As Byte()  'configuration Bit Write1
        Dim WB2 As Byte()  'configuration Bit Write2
        Dim WB3 As Byte()  'configuration Bit Write3
        Dim Dout As Byte()

        LI = New Byte() {&H40, &H0, &H0, &H0}
        WB1 = New Byte() {&H4C, &H2C, &H74, &H7C}
        WB2 = New Byte() {&H4C, &H2C, &H64, &H6C}
        WB3 = New Byte() {&H4C, &H2C, &H66, &H6E}
        Dout = New Byte() {0, 0, 0, 0}

        'Priog High Fuse(Lock Byte)
        LI(1) = HFuseByte
        AVR_WR_HV(4, LI, WB1, Dout, er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_SDO_Wait_HV(er)

        If er <> ERR_Valid Then
            Return
        End If

        'Priog Low Fuse(Lock Byte)
        LI(1) = LFuseByte
        AVR_WR_HV(4, LI, WB2, Dout, er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_SDO_Wait_HV(er)

        If er <> ERR_Valid Then
            Return
        End If

        'Priog Extended Fuse(Lock Byte)
        LI(1) = EFuseByte
        AVR_WR_HV(4, LI, WB3, Dout, er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_SDO_Wait_HV(er)

        If er <> ERR_Valid Then
            Return
        End If

        er = ERR_Valid

    End Sub
    ''' <summary>
    ''' Sends the chip-erase frames (SDI &amp;H80 with SII &amp;H4C, &amp;H64, &amp;H6C) and returns
    ''' the result of the SDO wait. The HV erase has therefore finished when this returns.
    ''' </summary>
    Private Sub AVR_Erase_HV(ByRef er As Integer)

        Dim LI As Byte() '操作ビットのデータ
        Dim I7 As Byte()
        Dim Dout As Byte()

        LI = New Byte() {&H80, &H0, &H0}
        I7 = New Byte() {&H4C, &H64, &H6C}
        Dout = New Byte(2) {}

        'Erase Chip
        AVR_WR_HV(3, LI, I7, Dout, er)

        If er <> ERR_Valid Then
            Return
        End If

        AVR_SDO_Wait_HV(er)

    End Sub

    ''' <summary>
    ''' Splits the word address PageAdr into HighAdr and LowAdr, then runs four steps in order: load
    ''' the write command, fill the page buffer, program the page, and send a no-operation. Each
    ''' step runs only if the previous one left er at ERR_Valid.
    ''' </summary>
    Private Sub AVR_WriteFlash_HV(ByVal PageAdr As Integer, ByVal PageLength As Byte, ByRef WriteBuff() As Integer, ByRef er As Integer)
        Dim HighAdr As Byte
        Dim LowAdr As Byte

        'アドレスを上位と下位に分ける Fix Integer -> Byte
        HighAdr = (PageAdr >> 8) And &HFF
        LowAdr = PageAdr And &HFF

        AVR_LoadWriteFlashCommand_HV(er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_LoadFlashPageBuffer_HV(PageLength, HighAdr, LowAdr, WriteBuff, er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_ProgramFlashPage_HV(HighAdr, er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_LoadNoOperationCommand_HV(er)

    End Sub

    ''' <summary>
    ''' Loads the read-flash command and then reads PageLength words in one exchange, addressed from
    ''' the split PageAdr.
    ''' </summary>
    Private Sub AVR_ReadFlash_HV(ByVal PageAdr As Integer, ByVal PageLength As Byte, ByRef ReadBuff() As Integer, ByRef er As Integer)
        Dim HighAdr As Byte
        Dim LowAdr As Byte

        'アドレスを上位と下位に分ける Fix Integer -> Byte
        HighAdr = (PageAdr >> 8) And &HFF
        LowAdr = PageAdr And &HFF

        'フラッシュメモリの読み込み命令
        AVR_LoadReadFlashCommand_HV(er)
        If er <> ERR_Valid Then
            Return
        End If

        'フラッシュメモリの読み込み
        AVR_ReadFlashLowAndHighBytes_HV(PageLength, HighAdr, LowAdr, ReadBuff, er)
    End Sub

    ''' <summary>
    ''' Runs the same four steps as AVR_WriteFlash_HV, using the EEPROM command, buffer and page
    ''' routines.
    ''' </summary>
    Private Sub AVR_WriteEEPROM_HV(ByVal PageAdr As Integer, ByVal PageLength As Byte, ByRef WriteBuff() As Integer, ByRef er As Integer)
        Dim HighAdr As Byte
        Dim LowAdr As Byte

        'アドレスを上位と下位に分離する Fix Integer -> Byte
        HighAdr = (PageAdr >> 8) And &HFF
        LowAdr = PageAdr And &HFF

        'EEPROM書き込み命令
        AVR_LoadWriteEEPROMCommand_HV(er)
        If er <> ERR_Valid Then
            Return
        End If

        'EEPROMバッファーにデータを書く
        AVR_LoadEEPROMPageBuffer_HV(PageLength, HighAdr, LowAdr, WriteBuff, er)
        If er <> ERR_Valid Then
            Return
        End If

        'EEPROMページを書き込む
        AVR_ProgramEEPROMPage_HV(HighAdr, er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_LoadNoOperationCommand_HV(er)

    End Sub

    ''' <summary>
    ''' Loads the read-EEPROM command, then reads PageLength bytes starting at the split PageAdr.
    ''' </summary>
    Private Sub AVR_ReadEEPROM_HV(ByVal PageAdr As Integer, ByVal PageLength As Byte, ByRef ReadBuff() As Integer, ByRef er As Integer)

        Dim HighAdr As Byte
        Dim LowAdr As Byte

        'アドレスを上位と下位に分離する Fix Integer -> Byte
        HighAdr = (PageAdr >> 8) And &HFF
        LowAdr = PageAdr And &HFF

        AVR_LoadReadEEPROMCommand_HV(er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_ReadEEPROMByte_HV(PageLength, HighAdr, LowAdr, ReadBuff, er)

    End Sub

    ''' <summary>
    ''' A single frame, SDI &amp;H10 with SII &amp;H4C, precedes the buffer loads in
    ''' AVR_WriteFlash_HV.
    ''' </summary>
    Private Sub AVR_LoadWriteFlashCommand_HV(ByRef er As Integer)
        Dim LI As Byte() '操作ビットのデータ
        Dim I7 As Byte()
        Dim Dout As Byte()

        LI = New Byte() {&H10} 'Load Commands for Flash High and Low Page Buffer
        I7 = New Byte() {&H4C}
        Dout = New Byte(0) {}
        AVR_WR_HV(1, LI, I7, Dout, er)

    End Sub

    ''' <summary>
    ''' Five frames per word: the low address with &amp;H0C, the low data with &amp;H2C, the high
    ''' data with &amp;H3C, then two zero frames with &amp;H7D and &amp;H7C. All words go out in one
    ''' exchange. For 64 words that is 320 frames, which fits the 321-entry arrays, and 320 × 22 =
    ''' 7040 port bytes, which fits AVR_WR_HV's 9001 entries. The high address is sent later by
    ''' AVR_ProgramFlashPage_HV.
    ''' </summary>
    Private Sub AVR_LoadFlashPageBuffer_HV(ByVal PageLength As Integer, ByVal HighAdr As Byte, ByVal LowAdr As Byte, ByRef WriteBuff() As Integer, ByRef er As Integer)
        Dim i As Byte
        Dim WriteDataLow As Byte
        Dim WriteDataHigh As Byte
        Dim LI As Byte()
        Dim Iin As Byte()
        Dim I7 As Byte()
        Dim Din As Byte()
        Dim Dout As Byte()
        Dim BitNum As Integer

        'ページ用 フラッシュメモリのバッファ書き込み
        LI = New Byte(4) {}
        I7 = New Byte(4) {}
        Din = New Byte(320) {}
        Iin = New Byte(320) {}
        Dout = New Byte(320) {}

        LI(0) = 0
        LI(1) = 0
        LI(2) = 0
        LI(3) = 0
        LI(4) = 0
        'Command
        I7(0) = &HC
        I7(1) = &H2C
        I7(2) = &H3C
        I7(3) = &H7D
        I7(4) = &H7C

        '1page PageLength(eg.8 or 16 or 32) * 2bytes 
        '--------------------------------------------
        For i = 0 To CByte(PageLength - 1)
            WriteDataHigh = (WriteBuff(i) >> 8) And &HFF  '上位データ
            WriteDataLow = WriteBuff(i) And &HFF          '下位データ
            ' LowAdr + i is Byte arithmetic and stays within 255 because pages are aligned. For
            ' example, a 64-word page starting at &HC0 ends at &HFF.
            Din(i * 5 + 0) = LowAdr + i    '下位アドレス
            Iin(i * 5 + 0) = I7(0)
            Din((i * 5) + 1) = WriteDataLow         '下位データ
            Iin(i * 5 + 1) = I7(1)
            Din((i * 5) + 2) = WriteDataHigh        '上位データ
            Iin(i * 5 + 2) = I7(2)
            Din((i * 5) + 3) = LI(3)                'NOP
            Iin(i * 5 + 3) = I7(3)
            Din((i * 5) + 4) = LI(4)
            Iin(i * 5 + 4) = I7(4)

        Next

        BitNum = PageLength * 5
        AVR_WR_HV(BitNum, Din, Iin, Dout, er)

    End Sub

    ''' <summary>
    ''' Sends HighAdr with SII &amp;H1C, then two zero frames with &amp;H64 and &amp;H6C, and waits
    ''' until SDO reads high.
    ''' </summary>
    Private Sub AVR_ProgramFlashPage_HV(ByVal HighAdr As Byte, ByRef er As Integer)
        Dim LI As Byte() '操作ビットのデータ
        Dim I7 As Byte()
        Dim Dout As Byte()

        LI = New Byte() {&H0, &H0, &H0}
        I7 = New Byte() {&H1C, &H64, &H6C}
        Dout = New Byte(2) {}

        'ページ用　フラッシュメモリの完了・書き込み命令
        LI(0) = HighAdr
        AVR_WR_HV(3, LI, I7, Dout, er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_SDO_Wait_HV(er)

    End Sub

    ''' <summary>
    ''' A single frame, SDI &amp;H02 with SII &amp;H4C, precedes the word reads in AVR_ReadFlash_HV.
    ''' </summary>
    Private Sub AVR_LoadReadFlashCommand_HV(ByRef er As Integer)
        Dim LI As Byte() '操作ビットのデータ
        Dim I7 As Byte()
        Dim Dout As Byte()

        LI = New Byte() {&H2}
        I7 = New Byte() {&H4C}
        Dout = New Byte(0) {}

        'フラッシュメモリの読み込み命令
        AVR_WR_HV(1, LI, I7, Dout, er)

    End Sub

    ''' <summary>
    ''' Six frames per word: the low address (&amp;H0C), the high address (&amp;H1C), then four zero
    ''' frames with &amp;H68, &amp;H6C, &amp;H78 and &amp;H7C. The SDO byte of frame 3 is the low
    ''' byte and that of frame 5 the high byte; word 1, for example, uses Dout(9) and Dout(11). For
    ''' 64 words that is 384 frames, which fits the 401-entry arrays, and 8448 port bytes.
    ''' </summary>
    Private Sub AVR_ReadFlashLowAndHighBytes_HV( _
                        ByVal PageLength As Integer, ByVal HighAdr As Byte, ByVal LowAdr As Byte, ByRef ReadBuff() As Integer, ByRef er As Integer)
        Dim i As Byte
        Dim LI As Byte()
        Dim Iin As Byte()
        Dim I7 As Byte()
        Dim Din As Byte()
        Dim Dout As Byte()
        Dim BitNum As Integer
        Dim BuffLow As Byte
        Dim BuffHigh As Byte

        'フラッシュメモリーの上位下位データの読み込み
        LI = New Byte(5) {}
        I7 = New Byte(5) {}
        Din = New Byte(400) {}
        Iin = New Byte(400) {}
        Dout = New Byte(400) {}

        LI(0) = 0
        LI(1) = 0
        LI(2) = 0
        LI(3) = 0
        LI(4) = 0
        LI(5) = 0

        'Command 0x0c 1c 68 6c 78 7c
        I7(0) = &HC
        I7(1) = &H1C
        I7(2) = &H68
        I7(3) = &H6C
        I7(4) = &H78
        I7(5) = &H7C

        For i = 0 To CByte(PageLength - 1)
            Din(i * 6 + 0) = LowAdr + i
            Iin(i * 6 + 0) = I7(0)
            Din((i * 6) + 1) = HighAdr
            Iin(i * 6 + 1) = I7(1)
            Din((i * 6) + 2) = LI(2)
            Iin(i * 6 + 2) = I7(2)
            Din((i * 6) + 3) = LI(3)
            Iin(i * 6 + 3) = I7(3)
            Din((i * 6) + 4) = LI(4)
            Iin(i * 6 + 4) = I7(4)
            Din((i * 6) + 5) = LI(5)
            Iin(i * 6 + 5) = I7(5)
        Next

        BitNum = PageLength * 6
        AVR_WR_HV(BitNum, Din, Iin, Dout, er)
        If er <> ERR_Valid Then
            Return
        End If

        For i = 0 To CByte(PageLength - 1)
            BuffHigh = Dout(i * 6 + 5)
            BuffLow = Dout(i * 6 + 3)
            ReadBuff(i) = (BuffHigh * &H100) + BuffLow
        Next

    End Sub

    ''' <summary>
    ''' A single frame, SDI &amp;H11 with SII &amp;H4C, precedes the EEPROM buffer loads.
    ''' </summary>
    Private Sub AVR_LoadWriteEEPROMCommand_HV(ByRef er As Integer)
        Dim LI As Byte() '操作ビットのデータ
        Dim I7 As Byte()
        Dim Dout As Byte()

        LI = New Byte() {&H11}
        I7 = New Byte() {&H4C}
        Dout = New Byte(1) {}
        AVR_WR_HV(1, LI, I7, Dout, er)

    End Sub

    ''' <summary>
    ''' Five frames per byte: the low address (&amp;H0C), the high address (&amp;H1C), the data
    ''' (&amp;H2C), then zero frames with &amp;H6D and &amp;H6C. The 21-entry arrays hold 4 bytes'
    ''' worth (20 frames), so PageLength must not exceed 4.
    ''' </summary>
    Private Sub AVR_LoadEEPROMPageBuffer_HV(ByVal PageLength As Integer, ByVal HighAdr As Byte, ByVal LowAdr As Byte, ByRef WriteBuff() As Integer, ByRef er As Integer)

        Dim i As Byte
        Dim WriteData As Byte
        Dim LI As Byte()
        Dim Iin As Byte()
        Dim I7 As Byte()
        Dim Din As Byte()
        Dim Dout As Byte()
        Dim BitNum As Integer
        'ページ用 EEPROMメモリの書き込み命令
        LI = New Byte(4) {}
        I7 = New Byte(4) {}

        LI(0) = 0
        LI(1) = 0
        LI(2) = 0
        LI(3) = 0
        LI(4) = 0


        I7(0) = &HC
        I7(1) = &H1C
        I7(2) = &H2C
        I7(3) = &H6D
        I7(4) = &H6C

        Din = New Byte(20) {}
        Iin = New Byte(20) {}
        Dout = New Byte(20) {}

        For i = 0 To CByte(PageLength - 1)
            WriteData = WriteBuff(i) And &HFF
            Din(i * 5 + 0) = LowAdr + i                '下位アドレス
            Iin(i * 5 + 0) = I7(0)

            Din((i * 5) + 1) = HighAdr
            Iin(i * 5 + 1) = I7(1)

            Din((i * 5) + 2) = WriteData        'データ
            Iin(i * 5 + 2) = I7(2)

            Din((i * 5) + 3) = LI(3)                'NO Option
            Iin(i * 5 + 3) = I7(3)

            Din((i * 5) + 4) = LI(4)
            Iin(i * 5 + 4) = I7(4)
        Next

        BitNum = PageLength * 5
        AVR_WR_HV(BitNum, Din, Iin, Dout, er)

    End Sub

    ''' <summary>
    ''' Sends two zero frames, SII &amp;H64 then &amp;H6C, and then waits for SDO to read high.
    ''' </summary>
    Private Sub AVR_ProgramEEPROMPage_HV(ByVal HighAdr As Byte, ByRef er As Integer)
        Dim LI As Byte() '操作ビットのデータ
        Dim I7 As Byte()
        Dim Dout As Byte()

        LI = New Byte() {&H0, &H0}
        I7 = New Byte() {&H64, &H6C}
        Dout = New Byte(1) {}
        AVR_WR_HV(2, LI, I7, Dout, er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_SDO_Wait_HV(er)

    End Sub
    ''' <summary>
    ''' Writes one byte per exchange instead of filling a page buffer. Each byte uses six frames
    ''' (low address, high address, data, then three zero frames) and is followed by an SDO wait.
    ''' </summary>
    Private Sub AVR_WriteEEPROMPageBytes_HV(ByVal PageLength As Integer, ByVal HighAdr As Byte, ByVal LowAdr As Byte, ByRef WriteBuff() As Integer, ByRef er As Integer)
        Dim i As Byte
        Dim WriteData As Byte
        Dim LI As Byte()
        Dim Du As Byte()
        Dim I7 As Byte()

        LI = New Byte(5) {}
        I7 = New Byte(5) {}

        LI(0) = 0
        LI(1) = 0
        LI(2) = 0
        LI(3) = 0
        LI(4) = 0
        LI(5) = 0

        'Command 0x0c 1c 2c 6d 64 6c
        I7(0) = &HC
        I7(1) = &H1C
        I7(2) = &H2C
        I7(3) = &H6D
        I7(4) = &H64
        I7(5) = &H6C

        Du = New Byte(5) {}

        For i = 0 To CByte(PageLength - 1)

            LI(0) = LowAdr + i
            LI(1) = HighAdr

            WriteData = WriteBuff(i) And &HFF
            LI(2) = WriteData        'データ

            AVR_WR_HV(6, LI, I7, Du, er)

            If er <> ERR_Valid Then
                Return
            End If

            AVR_SDO_Wait_HV(er)
        Next

    End Sub

    ''' <summary>
    ''' A single frame, SDI &amp;H03 with SII &amp;H4C, precedes the EEPROM byte reads.
    ''' </summary>
    Private Sub AVR_LoadReadEEPROMCommand_HV(ByRef er As Integer)
        Dim LI As Byte() '操作ビットのデータ
        Dim I7 As Byte()
        Dim Dout As Byte()

        LI = New Byte() {&H3}
        I7 = New Byte() {&H4C}
        Dout = New Byte(0) {}
        AVR_WR_HV(1, LI, I7, Dout, er)
    End Sub

    ''' <summary>
    ''' Four frames per byte: low address, high address, then two zero frames. The SDO byte of the
    ''' fourth frame is the data, so byte 2, for example, is Dout(11).
    ''' </summary>
    Private Sub AVR_ReadEEPROMByte_HV(ByVal PageLength As Integer, ByVal HighAdr As Byte, ByVal LowAdr As Byte, ByRef ReadBuff() As Integer, ByRef er As Integer)
        Dim i As Byte
        Dim LI As Byte()
        Dim Iin As Byte()
        Dim I7 As Byte()
        Dim Din As Byte()
        Dim Dout As Byte()
        Dim BitNum As Integer

        LI = New Byte(3) {}
        I7 = New Byte(3) {}

        LI(0) = 0
        LI(1) = 0
        LI(2) = 0
        LI(3) = 0

        Din = New Byte(20) {}
        Iin = New Byte(20) {}
        Dout = New Byte(20) {}

        'Command 0x0c 1C 68 6c
        I7(0) = &HC
        I7(1) = &H1C
        I7(2) = &H68
        I7(3) = &H6C
        For i = 0 To CByte(PageLength - 1)

            Din(i * 4 + 0) = LowAdr + i

            Iin(i * 4 + 0) = I7(0)
            Din(i * 4 + 1) = HighAdr
            Iin(i * 4 + 1) = I7(1)
            Din((i * 4) + 2) = LI(2)
            Iin(i * 4 + 2) = I7(2)
            Din((i * 4) + 3) = LI(3)
            Iin(i * 4 + 3) = I7(3)
        Next

        BitNum = PageLength * 4
        AVR_WR_HV(BitNum, Din, Iin, Dout, er)
        If er <> ERR_Valid Then
            Return
        End If

        For i = 0 To CByte(PageLength - 1)
            ReadBuff(i) = Dout((i * 4) + 3)
        Next
    End Sub

    ''' <summary>
    ''' Sends SDI &amp;H00 with SII &amp;H4C and then waits for SDO. Every HV page write ends with
    ''' this call, and Write_Flash sends it once more after the last page.
    ''' </summary>
    Private Sub AVR_LoadNoOperationCommand_HV(ByRef er As Integer)
        Dim LI As Byte() '操作ビットのデータ
        Dim I7 As Byte()
        Dim Dout As Byte()

        LI = New Byte() {&H0}
        I7 = New Byte() {&H4C}
        Dout = New Byte(0) {}
        AVR_WR_HV(1, LI, I7, Dout, er)
        If er <> ERR_Valid Then
            Return
        End If
        AVR_SDO_Wait_HV(er)

    End Sub

    ''' <summary>
    ''' Writes &amp;H17, &amp;H16 and &amp;H94 as separate one-byte exchanges, pausing 10, 1 and 1
    ''' ms; the step from &amp;H17 to &amp;H16 clears bit 0 (PWR). The mask then becomes &amp;HDF,
    ''' which turns bit 5 into an input so SDO can be sampled, still in mode 4.
    ''' </summary>
    Private Sub AVR_Enter_HV(ByRef er As Integer)
        Dim Dnum As Integer      'データ数
        Dim DataIn As Byte()
        Dim DataOut As Byte()
        Dim Pd As Byte           'ビットモードの設定値
        Dim MD As Byte

        DataIn = New Byte(66) {}
        DataOut = New Byte(66) {}
        'Programming Enable
        Dnum = 1
        DataIn(0) = &H17
        AVR_Output_HV(DataIn, DataOut, Dnum, er)
        If er <> ERR_Valid Then
            Return
        End If

        System.Threading.Thread.Sleep(10)
        Dnum = 1
        DataIn(0) = &H16
        AVR_Output_HV(DataIn, DataOut, Dnum, er)
        If er <> ERR_Valid Then
            Return
        End If

        System.Threading.Thread.Sleep(1)
        Dnum = 1
        DataIn(0) = &H94
        AVR_Output_HV(DataIn, DataOut, Dnum, er)
        If er <> ERR_Valid Then
            Return
        End If
        System.Threading.Thread.Sleep(1)
        MD = &HDF
        Pd = &H4
        FT_Status = FT_SetBitMode(FT_Handle, MD, Pd)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If

        System.Threading.Thread.Sleep(10)
        er = ERR_Valid

    End Sub

    ''' <summary>
    ''' Writes &amp;H16 and then &amp;H17, setting bit 0 (PWR) high again. It then sets mask 0,
    ''' making every line an input, in mode 4, with 10 ms pauses between the steps.
    ''' </summary>
    Private Sub AVR_Exit_HV(ByRef er As Integer)
        Dim Dnum As Integer
        Dim DataIn As Byte()
        Dim DataOut As Byte()
        Dim MD As Byte
        Dim pd As Byte

        DataIn = New Byte(66) {}
        DataOut = New Byte(66) {}

        Dnum = 1
        DataIn(0) = &H16
        AVR_Output_HV(DataIn, DataOut, Dnum, er)
        If er <> ERR_Valid Then
            Return
        End If
        System.Threading.Thread.Sleep(10)
        Dnum = 1
        DataIn(0) = &H17
        AVR_Output_HV(DataIn, DataOut, Dnum, er)
        If er <> ERR_Valid Then
            Return
        End If
        System.Threading.Thread.Sleep(10)
        MD = &H0
        pd = &H4
        FT_Status = FT_SetBitMode(FT_Handle, MD, pd)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If
        System.Threading.Thread.Sleep(10)
        er = ERR_Valid

    End Sub

    ''' <summary>
    ''' Builds and sends num frames in one exchange and decodes one SDO byte per frame. A frame is
    ''' 22 port bytes. SDO is bit 5 (&amp;H20) of the read-back, sampled at entries 2, 4, …, 16 of
    ''' the frame, and the +6 moves to the next frame, so frame 1 reads entries 24-38. With
    ''' 9001-entry buffers, num can reach 409.
    ''' </summary>
    Private Sub AVR_WR_HV(ByVal num As Integer, ByRef Din() As Byte, ByRef Iin() As Byte, _
                          ByRef Dout() As Byte, ByRef er As Integer)
        '     WriteByteにはWR信号を含む出力信号が入っており、
        'これをFT232及びFunduinoに入れる。
        'すると、FT232からシリアル信号が入ってくるので、ReadByteから読み込む。
        Dim bitnum As Integer
        Dim i As Integer
        Dim bit As Byte
        Dim Counter As Integer
        Dim WriteProgram(9000) As Byte '書き込み信号　　2倍になっている
        Dim WriteByte(9000) As Byte '読み込みデータ　2倍

        Counter = 0
        AVR_Instruction_HV(num, Din, Iin, WriteProgram, Counter, er)
        If er <> ERR_Valid Then
            Return
        End If

        AVR_Output_HV(WriteProgram, WriteByte, Counter, er)
        If er <> ERR_Valid Then
            Return
        End If

        'WriteByte信号にポートデータが返ってきているので、
        'ポート信号に戻してやる
        Counter = 0
        For i = 0 To num - 1
            Dout(i) = 0
            For bitnum = 7 To 0 Step -1
                Counter = Counter + 2
                If (WriteByte(Counter) And &H20) <> 0 Then
                    bit = 1
                Else
                    bit = 0

                End If
                Dout(i) <<= 1
                Dout(i) += bit

            Next

            Counter = Counter + 6
        Next

        er = ERR_Valid
    End Sub

    ''' <summary>
    ''' Frames each byte as eleven clock pairs: one leading pair with SDI and SII low, eight data
    ''' pairs MSB first carrying SDI (&amp;H40) from Din and SII (&amp;H8) from Iin, and two
    ''' trailing low pairs. The second entry of each pair adds &amp;H4 (SCI high). The base &amp;HB0
    ''' keeps bit 4 set only where i Mod 3 = 0. Example: for i = 0, a Din bit of 1 with an Iin bit
    ''' of 0 gives &amp;HF0 then &amp;HF4.
    ''' </summary>
    Private Sub AVR_Instruction_HV(ByVal num As Integer, _
                                   ByRef Din() As Byte, ByRef Iin() As Byte, _
                                   ByRef WriteBytes() As Byte, ByRef NumberOfBytes As Integer, _
                                   ByRef er As Integer)
        Dim bitnum As Integer
        Dim i As Integer
        Dim WriteByte As Byte
        Dim WriteBtyeBasic As Byte

        WriteBtyeBasic = &HB0

        For i = 0 To num - 1

            If (i Mod 3 = 0) Then
                WriteByte = WriteBtyeBasic And &HFF
            Else
                WriteByte = WriteBtyeBasic And &HEF
            End If

            '命令コマンド
            WriteBytes(NumberOfBytes) = WriteByte
            WriteBytes(NumberOfBytes + 1) = WriteByte Or &H4
            NumberOfBytes += 2

            For bitnum = 7 To 0 Step -1
                'DinのBit判定
                If (Din(i) And CByte(1 << bitnum)) <> 0 Then
                    WriteBytes(NumberOfBytes) = WriteByte Or &H40
                Else
                    WriteBytes(NumberOfBytes) = WriteByte
                End If

                'IinのBit判定
                If (Iin(i) And CByte(1 << bitnum)) <> 0 Then
                    WriteBytes(NumberOfBytes) = WriteBytes(NumberOfBytes) Or &H8
                End If

                WriteBytes(NumberOfBytes + 1) = WriteBytes(NumberOfBytes) Or &H4

                NumberOfBytes += 2
            Next
            WriteBytes(NumberOfBytes) = WriteByte
            WriteBytes(NumberOfBytes + 1) = WriteByte Or &H4
            NumberOfBytes = NumberOfBytes + 2
            WriteBytes(NumberOfBytes) = WriteByte
            WriteBytes(NumberOfBytes + 1) = WriteByte Or &H4
            NumberOfBytes = NumberOfBytes + 2
        Next

        er = ERR_Valid
    End Sub

    ''' <summary>
    ''' Makes up to 100 single-byte exchanges writing &amp;H90. It returns ERR_Valid as soon as bit
    ''' 5 of the sampled byte is set, and ERR_Invalid after the hundredth miss. No delay separates
    ''' the tries, so the time limit depends on the adapter rate.
    ''' </summary>
    Private Sub AVR_SDO_Wait_HV(ByRef er As Integer)
        Dim Counter As Integer 'SDO_Waitのループカウンター
        Dim LI As Byte()
        Dim Dout As Byte()

        LI = New Byte(0) {}
        Dout = New Byte(0) {}
        'Read SDO
        For Counter = 1 To 100
            LI(0) = &H90
            AVR_Output_HV(LI, Dout, 1, er)
            If (Dout(0) And &H20) <> 0 Then
                er = ERR_Valid
                Return
            End If
        Next

        er = ERR_Invalid
    End Sub

    ''' <summary>
    ''' Performs the same purge, write and read as AVR_Output_LV, and also returns ERR_Invalid when
    ''' zero bytes were written or read.
    ''' </summary>
    Private Sub AVR_Output_HV(ByRef WB() As Byte, ByRef RB() As Byte, ByVal NB As Integer, ByRef er As Integer)

        Dim Rvalue As Integer        'AVR_RW
        Dim Wvalue As Integer        'AVR_RW

        FT_Status = FT_Purge(FT_Handle, FT_PURGE_RX + FT_PURGE_TX)
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If

        FT_Status = FT_Write(FT_Handle, WB, NB, Wvalue)
        'AVR_WRにアウトプットポートデータ　信号を書き込む
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If

        If Wvalue = 0 Then
            er = ERR_Invalid
            Return
        End If

        FT_Status = FT_Read(FT_Handle, RB, NB, Rvalue)
        'AVR_WRにMISOのインプットポートデータ　信号を読み込む
        If FT_Status <> FT_OK Then
            er = ERR_Invalid
            Return
        End If

        If Rvalue = 0 Then
            er = ERR_Invalid
            Return
        End If

        er = ERR_Valid

    End Sub

#End Region

    ''' <summary>
    ''' Carries the resource message of whichever step failed. Firm_write_Click catches only this
    ''' type, while FT232RL_Serial_SelectedIndexChanged catches every exception.
    ''' </summary>
    Private Class AVR_RW_Exception
        Inherits ApplicationException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Class
