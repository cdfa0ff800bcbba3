Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' Keeps the application's licence state in shared fields and decides on each CheckLicense call
''' whether the program may run. Trial and no-dongle modes count down to an expiry date kept
''' encrypted in three places: the registry, a database column and a hidden temp file. Product mode
''' also needs a dongle, and client PCs only read the result another machine stored. The class also
''' decodes and validates product, licence and option codes. It does this with masks and shuffle
''' tables returned by native functions, which are keyed to the native link DLL's timestamp and
''' size.
''' </summary>
Public Class License
    ''' <summary>
    ''' ROCKEY2API形でインポートしているものに関しては テキスト変換禁止！
    ''' 　※.NETに合わせた形のAPIでインポートしているものは変換してOK
    ''' </summary>
    Public Enum CheckType
        ''' <summary>
        ''' These values are used as plain integers: IsInExpireDate and CheckLicense(Integer)
        ''' receive them as 0, 1, 2 and 3 and cast back, so renumbering would change which storage
        ''' slot a caller selects.
        ''' </summary>
        Trial = 0
        Product = 1
        Product_NoDongle = 2
        ClientPC = 3
    End Enum

    ''' <summary>
    ''' NoDongle is also the value CheckLicense returns when the check type matches none of its
    ''' cases; ServerNG only comes from the ClientPC path.
    ''' </summary>
    Public Enum ResultCode
        OK = 0
        NoDongle = 1
        Expired = 2
        ServerNG = 3
    End Enum

#Region "Fields"
    Friend Shared ReadOnly REG_PATH As String = "HKEY_CURRENT_USER\Software\SELRERIX\PetCrewKarte7"               '保存するレジストリパス

    ' db名、テーブル名、フィールド名
    Private Shared ReadOnly DB_NANE_USER As String = "altavex_petcrewkarte7"
    Private Shared ReadOnly DB_NANE_SYS As String = "altavex_petcrewkarte7_sys"       ' 2016/10/28 ZIP対応
    Private Shared ReadOnly DB_NANE_ZIP As String = "altavex_petcrewkarte7_zip"
    ''' <summary>
    ''' Every read and update of this table below runs without a WHERE clause, so the code treats it
    ''' as a single-row table: reads take Rows(0) and updates write every row.
    ''' </summary>
    Private Shared ReadOnly MST_SYSTEM As String = "mst_システム情報"
    ' レジストリキー
    Private Shared ReadOnly TERMINATE_DAYS As Integer = 30         ' 判定期限
    ' システム起動を禁止するまでに残された許容日数

    ' 体験版期限日のレジストリ復元用キー文字列
    Private Shared ReadOnly REG_VAL_TRIAL As String = "RCode-d"
    ' 製品版期限日のレジストリ復元用キー文字列
    Private Shared ReadOnly REG_VAL_PRODUCT As String = "RCode-p"
    ' キーなし期限日のレジストリ復元用キー文字列
    Private Shared ReadOnly REG_VAL_NODONGLE As String = "RCode-n"
    ' 一時ファイル名を設定する（tmp拡張子は付与しない）
    Private Shared ReadOnly TMP_TRIAL As String = "_Temp_d"
    ' 一時ファイル名を設定する（tmp拡張子は付与しない）
    Private Shared ReadOnly TMP_PRODUCT As String = "_Temp_p"
    ' 一時ファイル名を設定する（tmp拡張子は付与しない）
    Private Shared ReadOnly TMP_NODONGLE As String = "_Temp_n"

    ' ネットワークでレジストリ設定用
    Private Shared ReadOnly REG_NAME_NETWORK_SETTING As String = "Network Setting"
    ''' <summary>
    ''' _SetSrvPcNameShareFolderName reads the same registry value through the literal "Network
    ''' Path" rather than this field, so renaming the value means changing both places.
    ''' </summary>
    Private Shared ReadOnly REG_NAME_NETWORK_PATH As String = "Network Path"
#End Region

#Region "Fields-Private"
    ''' <summary>
    ''' Filled only by IsExpirationDate from the License/ProductCode registry value; GetLicenseCode
    ''' returns it, so it stays empty until that method has run.
    ''' </summary>
    Private Shared m_licenseCode As String = ""
    ''' <summary>
    ''' Set by LoadRunRestDate as yyyy/MM/dd text. On a first run it holds the newly granted date;
    ''' otherwise it holds the earliest stored date before the one-day adjustment that
    ''' LoadRunRestDate may write back.
    ''' </summary>
    Private Shared m_terminateDate As String = ""   ' 2013/09/28 追加
    ''' <summary>
    ''' Caches the last positive result so CheckLicense can skip the expiry calculation between
    ''' IsLicenseCheckTime intervals; any negative result clears it, which forces a full check on
    ''' the next call.
    ''' </summary>
    Private Shared is_ok_license As Boolean = False
    ''' <summary>
    ''' Minimum number of seconds between two full expiry checks, compared against the elapsed time
    ''' in IsLicenseCheckTime.
    ''' </summary>
    Private Shared interval As Integer = 10
    ''' <summary>
    ''' Set as a side effect whenever a storage slot is chosen (trial sets True, product and
    ''' no-dongle set False) and also writable through IsTrial, so it reflects whichever of those
    ''' happened last.
    ''' </summary>
    Private Shared is_trial As Boolean = False

    ''' <summary>
    ''' These three slot fields name the registry value, database column and temp file base name
    ''' that LoadRunRestDate and WriteTerminateDate read and write. They must be set together before
    ''' either method is called, which _IsInExpireDate, IsExpirationDate and
    ''' _GetTerminateDate_NoDongle each do.
    ''' </summary>
    Private Shared m_reg_valname As String = ""
    Private Shared m_db_fldname As String = ""
    Private Shared m_tmpfile_name As String = ""    ' 一時ファイル名

    ''' <summary>
    ''' Held in the form produced by IPAddress.TryParse when the name parses as an address,
    ''' otherwise exactly as given.
    ''' </summary>
    Private Shared m_srv_name As String = ""

    ''' <summary>
    ''' Default share name; _SetSrvPcNameShareFolderName replaces it through SetShareFolderName.
    ''' </summary>
    Private Shared m_srv_share_folder_name As String = "PetCrewKarte7"

    ''' <summary>
    ''' Remaining days from the latest LoadRunRestDate call: negative means the stored date has
    ''' passed, and zero is the last day still allowed.
    ''' </summary>
    Private Shared m_runRestDate As Integer

    ''' <summary>
    ''' Selects the branch taken by the parameterless CheckLicense; it stays Trial (value 0) until a
    ''' caller sets LicenseCheckType.
    ''' </summary>
    Private Shared m_check_type As CheckType

    ''' <summary>
    ''' Both values are computed once, when the class is first used, and passed to every native
    ''' getStr call. The DLL must exist in the current directory at that moment, because
    ''' FileInfo.Length throws for a missing file and the type initializer then fails.
    ''' </summary>
    Private Shared ReadOnly m_fdate As String = GetLastWriteDateNum(".\Selrerix.Link64.dll")
    Private Shared ReadOnly m_fsize As Integer = GetFileSize(".\Selrerix.Link64.dll")
#End Region

#Region "Properties"
    Public Shared ReadOnly Property GetLicenseCode() As String
        Get
            Return m_licenseCode
        End Get
    End Property

    Public Shared ReadOnly Property GetRunRestDate() As Integer
        Get
            Return m_runRestDate
        End Get
    End Property

    ''' <summary>
    ''' ライセンス失効日を返す
    ''' </summary>
    ''' <returns>ライセンス失効日</returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property GetTerminateDate() As String
        Get
            Return m_terminateDate
        End Get
    End Property

    Public Shared Property IsTrial() As Boolean
        Get
            Return is_trial
        End Get
        Set(ByVal value As Boolean)
            is_trial = value
        End Set
    End Property

    ''' <summary>
    ''' Constant False; client-PC mode is chosen through LicenseCheckType rather than through this
    ''' property.
    ''' </summary>
    Public Shared ReadOnly Property _IsClientPC() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Shared Property LicenseCheckType() As CheckType
        Get
            Return m_check_type
        End Get
        Set(ByVal value As CheckType)
            m_check_type = value
        End Set
    End Property

    ''' <summary>
    ''' サーバー名をIPアドレス表記に変換してから返す
    ''' ※　「\\」付加はしないよう、変更　2010/07/25
    ''' </summary>
    ''' <returns>サーバー名</returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property SERVER_NAME() As String
        Get
            Try
                Dim d As Net.IPAddress = Nothing
                ' Normalising on every read writes the result back to m_srv_name.
                ' IPAddress.TryParse also accepts forms such as a bare number, so a server name
                ' made only of digits comes back rewritten as a dotted address.
                If Net.IPAddress.TryParse(m_srv_name, d) Then
                    m_srv_name = d.ToString
                End If
            Catch ex As Exception

            End Try
            Return m_srv_name
        End Get
    End Property

    ''' <summary>
    ''' サーバー名をIPアドレスに変換してセット
    ''' </summary>
    ''' <value>サーバー名</value>
    ''' <remarks></remarks>
    Public Shared WriteOnly Property SetServerName() As String
        Set(ByVal value As String)
            Try
                Dim d As Net.IPAddress = Nothing
                ' Same normalisation as SERVER_NAME, applied before storing; a host name that does
                ' not parse as an address is kept unchanged.
                If Net.IPAddress.TryParse(value, d) Then
                    value = d.ToString
                End If
            Catch ex As Exception

            End Try
            m_srv_name = value
        End Set
    End Property

    Friend Shared ReadOnly Property SERVER_SHARE_FOLDER_NAME() As String
        Get
            Return m_srv_share_folder_name
        End Get
    End Property

    Public Shared WriteOnly Property SetShareFolderName() As String
        Set(ByVal value As String)
            m_srv_share_folder_name = value
        End Set
    End Property

    Private Shared ReadOnly Property CONNECTION_STRING_USER() As String
        Get
            ' Built anew on each access from the user database name and PW_CRYPT, so every
            ' database call here also makes a native getStr3 call.
            Return Connection.GetConnectionString(DB_NANE_USER, PW_CRYPT)
        End Get
    End Property

#End Region

#Region "Interop"
    ' ======================================================================================
    ' ROCKEY2 interfaces
    ' ======================================================================================

    ''' <summary>
    ''' 指定したタイプのドングルキーが存在するか否かを判断します。
    ''' </summary>
    ''' <returns>
    ''' 返り値として見つかったドングルキーの数を返します。0は1つも見つからなかったことを示します。
    ''' </returns>
    ''' <remarks></remarks>
    Public Declare Ansi Function RY2_Find Lib "ROCKEY2.DLL" () As Integer

    ''' <summary>
    ''' ドングルキーオープン関数
    ''' </summary>
    ''' <returns>
    '''ドングルキーのオープンが成功した場合、このパラメータにドングルキーハンドルへのポインタを設定します。以降ハンドル
    '''はRY2ドングルキーアクセスAPI関数に渡す事で、オープンされたキーの識別を行います。
    '''</returns>
    ''' <remarks>
    ''' RY2_Openによってオープンされたに触 ドングルキーハンドルは、RY2_Closeを呼び出す時に必要となります。
    ''' </remarks>
    Public Declare Ansi Function RY2_Open Lib "ROCKEY2.DLL" (ByVal mode As Integer, ByVal uid As UInteger, ByRef hid As UInteger) As Integer

    ''' <summary>
    ''' データ読み取り
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Declare Ansi Function RY2_Read Lib "ROCKEY2.DLL" (ByVal handle As Integer, _
                                                             ByVal block_index As Integer, _
                                                             ByVal buffer512 As String) As Integer

    ''' <summary>
    ''' データ記録
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Declare Ansi Function RY2_Write Lib "ROCKEY2.DLL" (ByVal handle As Integer, _
                                                              ByVal block_index As Integer, _
                                                              ByVal buffer512 As String) As Integer

    ''' <summary>
    ''' ドングルキークローズ関数
    ''' </summary>
    ''' <param name="handle">オープンされたドングルキーのハンドル。</param>
    ''' <remarks>
    ''' RY2_Openで返されたハンドルが渡される必要がある
    ''' </remarks>
    Public Declare Ansi Sub RY2_Close Lib "ROCKEY2.DLL" (ByVal handle As Integer)

    ''' <summary>
    ''' 引数で渡されたネットワークデバイスになっているドライブレターのネットパスの取得
    ''' </summary>
    ''' <param name="lpszLocalName"> ドライブレター</param>
    ''' <param name="lpszRemoteName">ネットパス格納文字列</param>
    ''' <param name="cbRemoteName">　ネットパス文字数</param>
    ''' <returns>うまくいったら0を返す</returns>
    ''' <remarks></remarks>
    Private Declare Ansi Function WNetGetConnection Lib "MPR.DLL" Alias "WNetGetConnectionA" (ByVal lpszLocalName As String, _
                                                                                             ByVal lpszRemoteName As String, _
                                                                                             ByRef cbRemoteName As Integer) As Integer

    ''' <summary>
    ''' The native functions take the DLL's timestamp text and size from m_fdate and m_fsize and
    ''' write their result into the supplied StringBuilder. The last integer selects which string
    ''' comes back: a shuffle permutation for getStr1 and getStr1_2, a key mask for getStr2, a
    ''' credential for getStr3.
    ''' </summary>
    <DllImport("Selrerix.Link64.dll", CallingConvention:=CallingConvention.StdCall)> _
    Private Shared Function getStr1(ByVal buf As StringBuilder, ByVal fdate As StringBuilder, ByVal fsize As Integer, ByVal suffle_val As Integer) As Integer
    End Function
    <DllImport("Selrerix.Link64.dll", CallingConvention:=CallingConvention.StdCall)> _
    Private Shared Function getStr2(ByVal buf As StringBuilder, ByVal fdate As StringBuilder, ByVal fsize As Integer, ByVal ref_type As Integer) As Integer
    End Function
    <DllImport("Selrerix.Link64.dll", CallingConvention:=CallingConvention.StdCall)> _
    Private Shared Function getStr3(ByVal buf As StringBuilder, ByVal fdate As StringBuilder, ByVal fsize As Integer, ByVal pw_type As Integer) As Integer
    End Function
    ' DLL:getStr1_2(StringBuilder, StringBuilder, int, int, int)()
    <DllImport("Selrerix.Link64.dll", CallingConvention:=CallingConvention.StdCall)> _
    Private Shared Function getStr1_2(ByVal buf As StringBuilder, ByVal fdate As StringBuilder, ByVal fsize As Integer, ByVal suffle_val As Integer, ByVal ver As Integer) As Integer
    End Function
#End Region

#Region "Static"
    ''' <summary>
    ''' Each access calls getStr2 again. DecodeProductCode_Rev0005 requires the result to equal one
    ''' fixed 24-character mask, and GetProductAlphabet indexes it Mod 24.
    ''' </summary>
    Private Shared ReadOnly Property RefProduct() As String
        Get
            Dim d As New StringBuilder
            getStr2(d, New StringBuilder(m_fdate), m_fsize, 1)
            Return d.ToString
        End Get
    End Property
    ''' <summary>
    ''' Indexed Mod 24 in _GetLicenseData to produce the letter that must match a licence code's
    ''' second character.
    ''' </summary>
    Private Shared ReadOnly Property RefLicense() As String
        Get
            Dim d As New StringBuilder
            getStr2(d, New StringBuilder(m_fdate), m_fsize, 2)
            Return d.ToString
        End Get
    End Property
    ''' <summary>
    ''' Source of the two leading letters of option codes, both when encoding and when _GetOptDecode
    ''' verifies them.
    ''' </summary>
    Private Shared ReadOnly Property RefOpt() As String
        Get
            Dim d As New StringBuilder
            getStr2(d, New StringBuilder(m_fdate), m_fsize, 3)
            Return d.ToString
        End Get
    End Property
#End Region

#Region "Methods-Public"

    ''' <summary>
    ''' Dispatches on LicenseCheckType. Trial and no-dongle modes recompute the remaining days only
    ''' when no positive result is cached or the throttle interval has elapsed, and each
    ''' recomputation records the outcome and time through SetLicenseResult. Product mode tests for
    ''' the dongle on every call before applying the same logic, and ClientPC only reads the stored
    ''' result.
    ''' </summary>
    Public Shared Function CheckLicense() As ResultCode
        Dim rc As ResultCode = ResultCode.NoDongle

        Select Case LicenseCheckType
            Case CheckType.Trial
                ' Because Or does not short-circuit, IsLicenseCheckTime runs on every call and
                ' resets its timer whenever it returns True, even when is_ok_license is already
                ' False. Example with interval 10: after a positive check at second 0, calls at
                ' seconds 3 and 7 return OK from the cache, and the call at second 10 recomputes
                ' and rewrites the stored result.
                If Not is_ok_license Or IsLicenseCheckTime() Then
                    If IsInExpireDate(0) Then
                        rc = ResultCode.OK
                        is_ok_license = True
                        SetLicenseResult(True)
                    Else
                        rc = ResultCode.Expired
                        is_ok_license = False
                        SetLicenseResult(False)
                    End If
                Else

                    rc = ResultCode.OK
                    ' 体験版もドングルの存在チェックのみ
                End If
            Case CheckType.Product
                ' The dongle test sits outside the throttle, so removing the key fails the very
                ' next call and clears the cache.
                If IsConnectDongle() Then
                    If Not is_ok_license Or IsLicenseCheckTime() Then

                        If IsInExpireDate(1) Then
                            rc = ResultCode.OK
                            is_ok_license = True
                            SetLicenseResult(True)
                        Else
                            rc = ResultCode.Expired
                            is_ok_license = False
                            SetLicenseResult(False)
                        End If
                    Else

                        rc = ResultCode.OK
                    End If

                Else

                    rc = ResultCode.NoDongle
                    is_ok_license = False
                    SetLicenseResult(False)
                End If
            Case CheckType.Product_NoDongle
                ' ドングルなし
                If Not is_ok_license Or IsLicenseCheckTime() Then
                    If IsInExpireDate(2) Then
                        rc = ResultCode.OK
                        is_ok_license = True
                        SetLicenseResult(True)
                    Else
                        rc = ResultCode.Expired
                        is_ok_license = False
                        SetLicenseResult(False)
                    End If
                Else
                    rc = ResultCode.OK
                End If
            Case CheckType.ClientPC
                ' サーバーチェック2008.11.03
                If GetLicenseCheckResult() Then
                    rc = ResultCode.OK
                    is_ok_license = True
                Else
                    rc = ResultCode.ServerNG
                    is_ok_license = False
                End If
        End Select

        Return rc
    End Function

    ''' <summary>
    ''' Same decision table as the parameterless overload, but the mode comes from the caller and
    ''' LicenseCheckType is left unchanged; an integer outside 0 to 3 matches no case and yields
    ''' NoDongle.
    ''' </summary>
    Public Shared Function CheckLicense(ByVal arg As Integer) As ResultCode
        Dim LICENSE_CHECK_TYPE As CheckType = arg
        Dim rc As ResultCode = ResultCode.NoDongle

        Select Case LICENSE_CHECK_TYPE
            Case CheckType.Trial
                If Not is_ok_license Or IsLicenseCheckTime() Then
                    If IsInExpireDate(0) Then
                        rc = ResultCode.OK
                        is_ok_license = True
                        SetLicenseResult(True)
                    Else
                        rc = ResultCode.Expired
                        is_ok_license = False
                        SetLicenseResult(False)
                    End If
                Else

                    rc = ResultCode.OK
                    ' 体験版もドングルの存在チェックのみ
                End If
            Case CheckType.Product
                If IsConnectDongle() Then

                    If Not is_ok_license Or IsLicenseCheckTime() Then
                        If IsInExpireDate(1) Then
                            rc = ResultCode.OK
                            is_ok_license = True
                            SetLicenseResult(True)
                        Else
                            rc = ResultCode.Expired
                            is_ok_license = False
                            SetLicenseResult(False)
                        End If
                    Else
                        rc = ResultCode.OK
                    End If
                Else

                    rc = ResultCode.NoDongle
                    is_ok_license = False
                    SetLicenseResult(False)
                End If
            ' Unlike the parameterless overload, this branch is not throttled: every call reloads
            ' the three stored dates, rewrites them and records the result.
            Case CheckType.Product_NoDongle
                ' ドングルなし
                If IsInExpireDate(2) Then
                    rc = ResultCode.OK
                    is_ok_license = True
                    SetLicenseResult(True)
                Else
                    rc = ResultCode.Expired
                    is_ok_license = False
                    SetLicenseResult(False)
                End If
            Case CheckType.ClientPC

                ' サーバーチェック2008.11.03
                If GetLicenseCheckResult() Then
                    rc = ResultCode.OK
                    is_ok_license = True
                Else
                    rc = ResultCode.ServerNG
                    is_ok_license = False
                End If
        End Select

        Return rc
    End Function

    ''' <summary>
    ''' Public entry for the private check; arg is a CheckType value from 0 to 2.
    ''' </summary>
    Public Shared Function IsInExpireDate(ByVal arg As Integer) As Boolean  ' 2013/09/18 名称変更:ライセンス認証が通っているかどうかの判断
        Return _IsInExpireDate(arg)
    End Function

    ' システム起動日数のチェック
    Private Shared Function _IsInExpireDate(ByVal arg As Integer) As Boolean  ' 2013/09/18 名称変更:ライセンス認証が通っているかどうかの判断

        Dim lic_type As CheckType = arg

        ' Values other than 0, 1 and 2 leave the slot fields as an earlier call set them, so the
        ' dates of that earlier slot are checked again.
        If lic_type = CheckType.Trial Then
            is_trial = True
            m_reg_valname = REG_VAL_TRIAL
            m_db_fldname = "system_体験版期限日"
            m_tmpfile_name = TMP_TRIAL
        ElseIf lic_type = CheckType.Product Then
            is_trial = False
            m_reg_valname = REG_VAL_PRODUCT
            m_db_fldname = "system_製品版期限日"
            m_tmpfile_name = TMP_PRODUCT
        ElseIf lic_type = CheckType.Product_NoDongle Then
            is_trial = False
            m_reg_valname = REG_VAL_NODONGLE
            m_db_fldname = "system_キーなし期限日"
            m_tmpfile_name = TMP_NODONGLE
        End If

        ' Zero remaining days still counts as valid, so the program runs on the expiry day itself
        ' and stops the day after.
        m_runRestDate = LoadRunRestDate(Today.ToString("yyyy/MM/dd"))

        '2013/12/23 修正
        If m_runRestDate >= 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' The Static lastCheck keeps its value for the whole process. The first call returns True;
    ''' later calls return True only when at least interval seconds have passed since the last True,
    ''' and only a True moves the mark. Example: True at second 0, False at second 4, True at second
    ''' 10. The time is stored as text at one-second resolution and parsed back; if parsing fails,
    ''' the result stays True.
    ''' </summary>
    Private Shared Function IsLicenseCheckTime() As Boolean
        Static lastCheck As String = ""

        Dim ret As Boolean = True

        Dim now_datetime As DateTime = Now
        Dim last_datetime As DateTime

        If Not lastCheck.Equals("") Then
            If DateTime.TryParse(lastCheck, last_datetime) Then

                If (now_datetime - last_datetime).TotalSeconds >= interval Then
                    ret = True
                Else
                    ret = False
                End If
            End If
        End If

        If ret Then
            lastCheck = now_datetime.ToString("yyyy/MM/dd HH:mm:ss")
        End If

        Return ret
    End Function

    ''' <summary>
    ''' 失効日判定
    ''' </summary>
    ''' <returns>真：失効前 偽：失効後</returns>
    ''' <remarks></remarks>
    Private Shared Function IsExpirationDate() As Boolean
        Dim ret As Boolean = False

        ' オフラインライセンスコードの読込（旧:サーバ上ファイルから読込）
        m_licenseCode = Common.GetRegValue("License", "ProductCode", "")
        ' Chooses the trial slot when no product code is stored in the registry and the product
        ' slot otherwise, then applies the same rule as _IsInExpireDate: valid while the remaining
        ' days are zero or more.
        If m_licenseCode.Equals("") Then
            is_trial = True
            m_reg_valname = "RCode-d"
            m_db_fldname = "system_体験版期限日"
            m_tmpfile_name = TMP_TRIAL
        Else
            is_trial = False
            m_reg_valname = "RCode-p"
            m_db_fldname = "system_製品版期限日"
            m_tmpfile_name = TMP_PRODUCT
        End If

        m_runRestDate = LoadRunRestDate(Today.ToString("yyyy/MM/dd"))

        If m_runRestDate >= 0 Then
            ret = True
        Else
            ret = False
        End If
        Return ret
    End Function

    ' モード別のレジストリキーの取得
    Private Shared Function LoadRunRestDate(ByVal strToday As String) As Integer


        ' Each of the three stores yields a pair: the days left according to DecodeRestDate and
        ' the decrypted date text. An empty store gives 99999999 days and today's date, and so
        ' does a store whose text does not parse as a date. That value acts as "absent" because it
        ' is larger than any real count.
        Dim regtxt As String = ""
        Dim reg_restdate As Integer                 ' レジストリに格納されていた残数日数
        Dim reg_terminateDate As String             ' レジストリに格納されていた失効日
        Dim db_restdate As Integer                  ' データベースに格納されていた残数日数
        Dim db_terminateDate As String              ' データベースに格納されていた失効日
        Dim file_restdate As Integer                ' 一時ファイルに格納されていた残数日数
        Dim file_terminateDate As String            ' 一時ファイルに格納されていた失効日


        ' The registry copy sits in the System section under the value named by m_reg_valname.
        regtxt = Common.GetRegValue("System", m_reg_valname, "")
        If Not regtxt.Equals("") Then

            reg_restdate = DecodeRestDate(regtxt, PW_CRYPT)
            reg_terminateDate = Crypto.DecryptString(regtxt, PW_CRYPT)
        Else
            reg_restdate = 99999999
            reg_terminateDate = strToday
        End If

        regtxt = ""
        ' Connection errors and a null column end in the Catch, so the database copy then counts
        ' as an empty store.
        Using db As New SqlConnection(CONNECTION_STRING_USER)
            Try
                Dim cmd As SqlCommand = db.CreateCommand
                cmd.CommandText = "SELECT " & m_db_fldname & " FROM " & MST_SYSTEM

                db.Open()
                regtxt = cmd.ExecuteScalar
            Catch ex As Exception

                regtxt = ""
            End Try
        End Using
        If Not regtxt.Equals("") Then

            db_restdate = DecodeRestDate(regtxt, PW_CRYPT)
            db_terminateDate = Crypto.DecryptString(regtxt, PW_CRYPT)
        Else
            db_restdate = 99999999
            db_terminateDate = strToday
        End If

        regtxt = ""
        ' The temp copy lives in the user's temp folder as the slot name plus .tmp and is read as
        ' Shift_JIS, matching how WriteTerminateDate and SetExpirationDate write it.
        Dim tmp_filename As String = Path.GetTempPath() & m_tmpfile_name & ".tmp"
        If File.Exists(tmp_filename) Then
            Try
                regtxt = File.ReadAllText(tmp_filename, Encoding.GetEncoding("shift_jis"))

            Catch ex As Exception

                regtxt = ""
            End Try
        End If
        If Not regtxt.Equals("") Then

            file_restdate = DecodeRestDate(regtxt, PW_CRYPT)
            file_terminateDate = Crypto.DecryptString(regtxt, PW_CRYPT)
        Else
            file_restdate = 99999999
            file_terminateDate = strToday
        End If

        Dim terminateDate As Date               ' ライセンス失効日
        Dim rest_day As Integer = 0             ' ライセンス残数日数
        ' Only when all three stores are absent is this treated as a first run: TERMINATE_DAYS
        ' (30) days are granted from today and written to all three stores. Removing just one or
        ' two copies does not restart the period, because a remaining copy still supplies the
        ' lowest count.
        If reg_restdate = 99999999 And db_restdate = 99999999 And file_restdate = 99999999 Then

            ' モードキーなし(99999999) 
            Dim init_days As Integer = TERMINATE_DAYS
            rest_day = init_days
            terminateDate = CDate(strToday).AddDays(init_days)
            WriteTerminateDate(rest_day, terminateDate.ToString("yyyy/MM/dd"))
            reg_restdate = rest_day
            db_restdate = rest_day
            file_restdate = rest_day

            reg_terminateDate = terminateDate.ToString("yyyy/MM/dd")
            db_terminateDate = terminateDate.ToString("yyyy/MM/dd")
            file_terminateDate = terminateDate.ToString("yyyy/MM/dd")
            m_terminateDate = terminateDate.ToString("yyyy/MM/dd")
            Return rest_day

        Else


            Dim lowest_restdate As Integer              ' 一番残数の少ない残数日数
            Dim lowest_terminate_date As String         ' 一番残数の少ない方の失効日


            ' The lowest count wins. Ties go to the registry first and then the database, because
            ' only a strictly smaller value replaces the current choice. Example: registry 20,
            ' database 15 and file 18 select the database's date.
            lowest_restdate = reg_restdate
            lowest_terminate_date = reg_terminateDate

            If db_restdate < lowest_restdate Then

                lowest_restdate = db_restdate
                lowest_terminate_date = db_terminateDate
            End If

            If file_restdate < lowest_restdate Then

                lowest_restdate = file_restdate
                lowest_terminate_date = file_terminateDate
            End If

            rest_day = lowest_restdate

            ' start keeps the count as DecodeRestDate computed it, which for a December date runs
            ' to the 7th of January of the next year. rest_day is then recomputed as the plain day
            ' difference between the chosen date and today, using OLE automation day numbers.
            Dim start As Integer = rest_day
            rest_day = CDate(lowest_terminate_date).ToOADate - CDec(CDate(strToday).ToOADate)
            terminateDate = CDate(lowest_terminate_date)
            ' A chosen date on 31 December gets 7 extra days, matching the December rule in
            ' DecodeRestDate. Example: 31 December ten days ahead gives 10 + 7 = 17, equal to
            ' start. 20 December ten days ahead gives 10 while start counts 28, and 10 is
            ' returned.
            If lowest_terminate_date.EndsWith("12/31") Then
                rest_day += 7
            End If

            ' If the date-based count exceeds the decoded count, the decoded count is returned and
            ' the date written back moves one day earlier. A zero or negative count is returned
            ' unchanged.
            If rest_day > 0 Then
                If rest_day > start Then

                    rest_day = start
                    terminateDate = terminateDate.AddDays(-1)
                End If
            End If
            ' The chosen date, adjusted or not, is written to all three stores. A copy that had
            ' been changed to a later date is therefore overwritten by the earliest one at the
            ' next full check.
            WriteTerminateDate(start, terminateDate.ToString("yyyy/MM/dd"))
            ' m_terminateDate takes the chosen date before the one-day adjustment, so in the
            ' clamped case it differs from the date just written.
            m_terminateDate = lowest_terminate_date
            Return rest_day
        End If
    End Function

    ''' <summary>
    ''' Any December date is counted as if it were the 7th of January of the following year; other
    ''' dates give the plain number of days from today. Example: a stored 20 December read on 1
    ''' December gives 37. Text that does not parse as a date gives the 99999999 "absent" value.
    ''' </summary>
    Private Shared Function DecodeRestDate(ByVal encrypted_date As String, ByVal password As String) As Integer
        Dim decryptstr As String = Crypto.DecryptString(encrypted_date, password)

        Dim decdate As Date
        If DateTime.TryParse(decryptstr, decdate) Then
            Dim dt As Date = CDate(decryptstr)
            If dt.Month = 12 Then
                dt = CDate(CStr(dt.Year + 1) & "/01/07")
            End If
            Return (dt - Today).Days
        Else
            Return 99999999
        End If
    End Function

    ''' <summary>
    ''' Plain day difference without the December rule, with the same 99999999 result for text that
    ''' does not parse as a date.
    ''' </summary>
    Private Shared Function GetRestDate(ByVal terminatedate As String) As Integer
        Dim dateval As Date
        If DateTime.TryParse(terminatedate, dateval) Then
            Return (CDate(terminatedate) - Today).Days
        Else
            Return 99999999
        End If
    End Function
    ' モード別のレジストリキーの書き込み
    Private Shared Sub WriteTerminateDate(ByVal intRestDays As Integer, ByVal strTerminateDate As Date)

        ' The strTerminateDate parameter is a Date, so a caller's text is converted on entry and
        ' turned back into text by Visual Basic's date conversion before encryption. The same
        ' encrypted form goes to all three stores so that LoadRunRestDate reads each of them the
        ' same way.
        Common.SetRegValue("System", m_reg_valname, Crypto.EncryptString(strTerminateDate, PW_CRYPT))


        ' The update has no WHERE clause and sets the column in every row. Failures are ignored,
        ' so the database copy can lag behind the registry and temp-file copies.
        Using db As New SqlConnection(CONNECTION_STRING_USER)
            Try
                Dim cmd As SqlCommand = db.CreateCommand()
                Dim update_str As String = "UPDATE " & MST_SYSTEM & " SET " & m_db_fldname & " = @value"
                cmd.CommandText = update_str
                cmd.Parameters.AddWithValue("@value", Crypto.EncryptString(strTerminateDate, PW_CRYPT))
                db.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End Using

        ' ファイルの作成日時と最終アクセス及び最終書込時間を変更しない
        Dim tmp_filename As String = Path.GetTempPath() & m_tmpfile_name & ".tmp"
        ' The old write and access times are captured before the delete and restored after the
        ' write, so the file's timestamps do not change with the rewrite; when no file existed,
        ' both become the current time.
        Dim lastWriteTime As Date = Now
        Dim lastAccessTime As Date = Now
        If File.Exists(tmp_filename) Then

            lastWriteTime = File.GetLastWriteTime(tmp_filename)
            lastAccessTime = File.GetLastAccessTime(tmp_filename)
        End If
        Try

            ' The delete comes first because WriteAllText cannot open an existing hidden file for
            ' writing. Any failure in this sequence is swallowed and leaves the temp copy missing
            ' or stale.
            File.Delete(tmp_filename)
            File.WriteAllText(tmp_filename, Crypto.EncryptString(strTerminateDate, PW_CRYPT), Encoding.GetEncoding("shift_jis"))
            File.SetAttributes(tmp_filename, FileAttributes.Hidden)
            File.SetLastWriteTime(tmp_filename, lastWriteTime)
            File.SetLastAccessTime(tmp_filename, lastAccessTime)
        Catch ex As Exception
        End Try

    End Sub

    ' WCF面ライセンス認証結果は認証結果と認証日をドングルとDBで保持しておく
    Private Shared Function GetLicenseCheckResult() As Boolean
        ' Reads the first row, and the stored result column must convert to Boolean. The
        ' authentication time is decrypted, but the value is not used. Every exception, including
        ' an empty table or a null result, returns False.
        Using adp As New SqlDataAdapter("SELECT * FROM " & MST_SYSTEM, CONNECTION_STRING_USER)
            Try
                Dim tbl As New DataTable
                adp.Fill(tbl)
                Dim result As Boolean = tbl.Rows(0)("system_ライセンス認証結果")
                If Not IsDBNull(tbl.Rows(0)("system_ライセンス認証日時")) Then
                    Crypto.DecryptString(tbl.Rows(0)("system_ライセンス認証日時"), PW_CRYPT)
                End If
                Return result
            Catch ex As Exception
                Return False
            End Try
        End Using
    End Function

    ' WCF面ライセンス認証結果は認証結果と認証日をドングルとDBで保持しておく
    Private Shared Sub SetLicenseResult(ByVal result As Boolean)
        ' Writes 1 or 0 and the current time as encrypted yyyy/MM/dd HH:mm:ss text to every row. A
        ' database failure is ignored, so CheckLicense's return value never depends on this write.
        Using db As New SqlConnection(CONNECTION_STRING_USER)
            Try
                Dim cmd As SqlCommand = db.CreateCommand
                Dim sql As String = "UPDATE " & MST_SYSTEM & " SET"
                sql &= " system_ライセンス認証結果 = " & If(result, "1", "0")
                sql &= ", system_ライセンス認証日時 = @authdate"
                cmd.CommandText = sql
                cmd.Parameters.AddWithValue("@authdate", Crypto.EncryptString(Now.ToString("yyyy/MM/dd HH:mm:ss"), PW_CRYPT))
                db.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' USB KEYが存在するか否かを判断する
    ''' </summary>
    ''' <returns>0は見つからなかったという事を表す</returns>
    ''' <remarks></remarks>
    Public Shared Function IsConnectDongle() As Boolean
        ' Counts attached keys through the dongle library's find call; any count above zero
        ' passes, and the key is neither opened nor read here.
        If RY2_Find() <= 0 Then Return False
        Return True
    End Function

    'メソッドを切り替える関数
    Public Shared Function CheckProductCode(ByVal product_code As String) As Boolean
        Return _CheckProductCode(product_code)
    End Function

    ''' <summary>
    ''' プロダクトコード判定処理
    ''' </summary>
    ''' <param name="product_code">プロダクトコード文字列</param>
    ''' <returns>True:プロダクトコード認証正常 False:認証NG</returns>
    ''' <remarks></remarks>
    Private Shared Function _CheckProductCode(ByVal product_code As String) As Boolean
        ' Decoded data must be "uid,serial,type" with a 10-character uid, a 4-character serial and
        ' a single type digit from 0 to 4. A non-numeric type makes CInt throw, and the Catch
        ' turns that into False.
        Try
            '文字を崩してプロダクト情報ひとそろいに
            Dim product_data As String = GetProductData(product_code)

            If product_data Is Nothing Then
                Return False
            End If

            Dim arrayData() As String = product_data.Split(","c)

            ' 3文字で分解できなかったらエラー
            If arrayData.Length <> 3 Then
                Return False
            End If

            Dim uid As String = arrayData(0)
            Dim serial_no As String = arrayData(1)
            Dim product_type As String = arrayData(2)

            ' ソフトウェアコードが10桁でなかったらエラー
            If uid.Length <> 10 Then
                Return False
            End If

            ' シリアルナンバーが4桁でなかったらエラー
            If serial_no.Length <> 4 Then
                Return False
            End If

            ' プロダクトタイプが0～4(数値)でなかったらエラー
            If product_type.Length <> 1 Then
                Return False
            End If
            If CInt(product_type) < 0 OrElse CInt(product_type) > 4 Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

        ' ここまで来てエラーがなければTrueを返す
        Return True
    End Function
    'メソッドを切り替える関数
    Public Shared Function GetProductData(ByVal product_code As String) As String
        ' Returns Nothing when the time zone check fails or the code does not decode.
        Return DecodeProductCode(product_code)

    End Function
    'メソッドを切り替える関数
    Public Shared Function GetSerialNo(ByVal product_code As String) As String
        Return _GetSerialNo(product_code)
    End Function

    ''' <summary>
    ''' シリアルナンバー取得処理
    ''' </summary>
    ''' <param name="product_code">プロダクトコード文字列</param>
    ''' <returns>シリアルナンバー オブジェクト</returns>
    ''' <remarks>認証に問題ある場合はNothingを返す</remarks>
    Private Shared Function _GetSerialNo(ByVal product_code As String) As String
        ' Returns the middle field of the decoded data, or Nothing if decoding fails or the split
        ' gives other than three parts; field lengths are not validated here.
        Dim product_data As String = DecodeProductCode(product_code)
        If product_data Is Nothing Then
            Return Nothing
        End If
        Dim arrayData() As String = product_data.Split(","c)
        If arrayData.Length <> 3 Then
            Return Nothing
        End If
        Return arrayData(1)
    End Function

    'メソッドを切り替える関数
    Public Shared Function GetProductType(ByVal product_code As String) As String
        Return _GetProductType(product_code)
    End Function
    ''' <summary>
    ''' プロダクトタイプを取得する処理
    ''' </summary>
    ''' <param name="product_code">プロダクトコード文字列</param>
    ''' <returns>プロダクトタイプ</returns>
    ''' <remarks>プロダクトタイプを取得する</remarks>
    Private Shared Function _GetProductType(ByVal product_code As String) As String
        ' Returns the third field, the one-digit product type, under the same Nothing rules as
        ' _GetSerialNo.
        Dim product_data As String = DecodeProductCode(product_code)
        If product_data Is Nothing Then
            Return Nothing
        End If
        Dim arrayData() As String = product_data.Split(","c)
        If arrayData.Length <> 3 Then
            Return Nothing
        End If
        Return arrayData(2)
    End Function

    ''' <summary>
    ''' ソフトウェアコード、シリアルナンバー、プロダクトタイプを取得する
    ''' </summary>
    ''' <param name="product_code">プロダクトコード</param>
    ''' <returns>デコード後オブジェクト</returns>
    ''' <remarks>認証に問題ある場合はnothingを返す</remarks>
    Private Shared Function DecodeProductCode(ByVal product_code As String) As String

        '2011/10/13 -----------------↓↓↓-------------------
        ' 標準時のチェック
        If Not CheckTimeZone() Then
            ' A time zone other than Tokyo Standard Time rejects every product code before any
            ' decoding, and CheckTimeZone has already shown its message.
            Return Nothing
        End If
        '2011/10/13 -----------------↑↑↑-------------------

        Return DecodeProductCode_Rev0005(product_code)

    End Function

    ''' <summary>
    ''' プロダクトコード復号処理　ver0005
    ''' </summary>
    ''' <param name="product_code">プロダクトコード文字列</param>
    ''' <returns>デコード後オブジェクト ０番：ソフトウェアコード　１番：シリアル　２番：プロダクトタイプ</returns>
    ''' <remarks></remarks>
    Private Shared Function DecodeProductCode_Rev0005(ByVal product_code As String) As String

        ' msg collects a step-by-step trace, each step number followed by OK or an error, which
        ' ShowErrorMessage displays when the mask or shuffle table is wrong or an exception
        ' occurs. Check-digit and letter mismatches return Nothing without showing it.
        Dim msg As New StringBuilder
        Dim res As String = Nothing
        Try
            msg.Append(vbCrLf & "1-")

            ' リバージョン用キーの取得
            Dim rev_key As String = ""
            ' The first five characters are a letter check that step 12 recomputes from the
            ' decoded digits; a shorter code is rejected here.
            If product_code.Length < 5 Then
                msg.Append("【エラー】：プロダクトコードが正しくありません。")
                Return Nothing
            End If
            rev_key = product_code.Substring(0, 5)
            msg.Append("OK")

            msg.Append(vbCrLf & "2-")
            ' シフト数の算出
            Dim shuffle_val As Integer = product_code.Substring(product_code.Length - 1, 1)
            Dim shuffle_val_1 As Integer = shuffle_val
            Dim shuffle_val_2 As Integer = shuffle_val
            msg.Append("OK(" & shuffle_val & ")")

            msg.Append(vbCrLf & "3-")
            ' プロダクトキーから、キーマスクを取得
            Dim key_mask As String = RefProduct
            ' The mask from the native library must equal this fixed 24-character string.
            ' Otherwise its Shift_JIS bytes are added to the trace as hex and decoding stops.
            If key_mask <> "ETXFLSAKCYWNGUHMPJRQDBVZ" Then
                msg.Append("【エラー】：")
                Dim bytes() As Byte = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(key_mask)
                msg.Append(vbCrLf & BitConverter.ToString(bytes).Replace("-", ""))
                ShowErrorMessage(msg.ToString, product_code)
                Return Nothing
            End If
            ' プロダクトコードより、マスクシフト数を取得
            Dim mask_shift_val As Integer = key_mask.IndexOf(product_code.Substring(1, 1))
            msg.Append("OK(" & mask_shift_val & ")")

            msg.Append(vbCrLf & "4-")
            ' 余分なハイフンと1文字目のリバージョンキーを削除する
            Dim tmp As String = product_code.Replace("-", "").Substring(5)
            msg.Append("OK")

            msg.Append(vbCrLf & "5-")
            ' 末尾の認証文字列を削除する
            tmp = tmp.Substring(0, tmp.Length - 1)
            msg.Append("OK")

            msg.Append(vbCrLf & "6-")
            ' オフセットデコード処理
            Dim str_after_offset_decode As String = GetOffsetDecodeStr(tmp, shuffle_val_1)
            msg.Append("OK(" & shuffle_val_1 & ")")

            msg.Append(vbCrLf & "7-")
            ' 文字列をスクロールする
            Dim str_after_scroll_decode As String = str_after_offset_decode.Substring(str_after_offset_decode.Length - mask_shift_val) & str_after_offset_decode.Substring(0, str_after_offset_decode.Length - mask_shift_val)
            msg.Append("OK(" & mask_shift_val & ")")

            msg.Append(vbCrLf & "8-")
            ' シャッフル数の取得
            Dim err_msg_ref As String = ""
            ' The native permutation for the same digit undoes the scramble, and this variant also
            ' rejects a permutation that is not one of its ten known strings.
            Dim str_after_shuffle_decode As String = GetShuffleDecode_Rev0005(str_after_scroll_decode, shuffle_val_2, err_msg_ref)

            If str_after_shuffle_decode Is Nothing Then
                msg.Append("【エラー】：" & vbCrLf & err_msg_ref)
                ShowErrorMessage(msg.ToString, product_code)
                Return Nothing
            End If
            msg.Append("OK(" & shuffle_val_2 & ")")

            msg.Append(vbCrLf & "9-")

            ' シャッフルデコードされた文字列よりチェックデジットを取り除く
            Dim str_after_remove_checkdigit As String = str_after_shuffle_decode.Substring(0, str_after_shuffle_decode.Length - 2)
            msg.Append("OK")

            msg.Append(vbCrLf & "10-")

            ' プロダクト情報に分解する
            Dim uid As String = str_after_remove_checkdigit.Substring(0, 10)
            Dim serialno As String = str_after_remove_checkdigit.Substring(10, 4)
            Dim producttype As String = str_after_remove_checkdigit.Substring(14, 1)
            Dim reserve As String = str_after_remove_checkdigit.Substring(15, 1)
            msg.Append("OK")

            msg.Append(vbCrLf & "11-")
            ' チェックデジットのチェックを行う
            Dim check_digit As Integer = GetCheckDigit(str_after_shuffle_decode)
            If shuffle_val <> check_digit Then
                msg.Append("【エラー】：" & check_digit)
                Return Nothing
            End If
            msg.Append("OK")


            msg.Append("12-")

            ' プロダクト情報よりアルファベット情報を作成しリバージョンキーと比較する
            Dim retrieve_rev_key As String = GetProductAlphabet(str_after_shuffle_decode, mask_shift_val, uid, serialno, producttype)
            If rev_key <> retrieve_rev_key Then
                msg.Append("【エラー】：")
                Dim bytes() As Byte = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(retrieve_rev_key)
                msg.Append(vbCrLf & BitConverter.ToString(bytes).Replace("-", ""))
                Return Nothing
            End If
            msg.Append("OK")

            ' Only uid, serial and type are returned; the reserve character is not part of the
            ' result.
            res = uid & "," & serialno & "," & producttype
        Catch ex As Exception
            msg.Append("【エラー】：" & vbCrLf & ex.Message)
            ShowErrorMessage(msg.ToString, product_code)
            Return Nothing
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Shows the product code in quotes together with the step trace so the user can report both;
    ''' the call blocks until the box is dismissed.
    ''' </summary>
    Private Shared Sub ShowErrorMessage(ByVal err_msg As String, ByVal product_code As String)
        MessageBox.Show("" & _
                        "プロダクト認証でエラーが発生しました。" & _
                        "プロダクト情報の読み込み中にエラーが発生、またはプロダクト情報が破損している可能性があります。" & vbCrLf & _
                        vbCrLf & _
                        "※ PetCrewKarte7の再起動を行っても再度このメッセージが表示される場合は、この画面の写真を携帯電話などで撮影し、PetCrewKarte7起動時に表示されるエラーメッセージ、またはHome画面に表示されている「メール問い合わせ」からメールを送ってください。" & vbCrLf & _
                        vbCrLf & _
                        "プロダクトコード：" & """" & product_code & """" & vbCrLf & _
                        vbCrLf & vbCrLf & _
                        "■エラー情報--------------------" & _
                        err_msg & _
                        "", _
                        "プロダクト認証エラー", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
    End Sub

    ''' <summary>
    ''' チェックデジットを算出する処理
    ''' </summary>
    ''' <param name="src">文字列</param>
    ''' <returns>チェックデジット</returns>
    ''' <remarks>チェックデジットを算出する</remarks>
    Private Shared Function GetCheckDigit(ByVal src As String) As Integer
        ' Characters at odd indexes (1, 3, ...) weigh 3, those at even indexes weigh 1, and
        ' non-digits are skipped. The result is 10 minus the last digit of the weighted sum, or 0
        ' when that digit is 0. Example: "1234" gives an even sum of 1 + 3 = 4 and an odd sum of 2
        ' + 4 = 6; 6 × 3 + 4 = 22, so the check digit is 8. An empty string gives 0.
        Dim arrayString(src.Length - 1) As String
        For i As Integer = 0 To src.Length - 1
            arrayString(i) = src.Substring(i, 1)
        Next
        Dim odd_sum As Integer = 0
        For i As Integer = 1 To arrayString.Length - 1 Step 2
            If IsNumeric(arrayString(i)) Then
                odd_sum += CInt(arrayString(i))
            End If
        Next
        Dim even_sum As Integer = 0
        For i As Integer = 0 To arrayString.Length - 1 Step 2
            If IsNumeric(arrayString(i)) Then
                even_sum += CInt(arrayString(i))
            End If
        Next
        Dim check_val_tmp As String = CStr(odd_sum * 3 + even_sum)
        Dim check_val As String = check_val_tmp.Substring(check_val_tmp.Length - 1, 1)
        If check_val <> "0" Then
            Return 10 - CInt(check_val)
        Else
            Return 0

        End If
    End Function

    ''' <summary>
    ''' プロダクトのアルファベット文字列を作成
    ''' </summary>
    ''' <param name="src">プロダクトコード文字列</param> 
    ''' <param name="scroll_val">スクロール数</param>
    ''' <param name="uid">プロダクトID</param>
    ''' <param name="serial_no">プロダクトシリアル</param>
    ''' <param name="product_type">プロダクトタイプ</param>
    ''' <returns>プロダクトのアルファベット文字列</returns>
    ''' <remarks></remarks>
    Private Shared Function GetProductAlphabet(ByVal src As String, _
                                              ByVal scroll_val As Integer, _
                                              ByVal uid As String, _
                                              ByVal serial_no As String, _
                                              ByVal product_type As String) As String
        ' Builds five letters from the product mask. A comes from the digit sum of src Mod 24, B
        ' sits at the rotation index, and C comes from the digit sum of uid and serial Mod 24. D
        ' is at (9 − last uid digit) + (9 − last serial digit) + type, and E comes from the four
        ' letters' mask positions summed Mod 24. Every character of src, uid and serial must be a
        ' digit, or CInt throws.
        Dim key_mask As String = RefProduct
        Dim opt11 As Integer = 0
        For i As Integer = 0 To src.Length - 1
            opt11 = opt11 + CInt(src.Substring(i, 1))
        Next

        Dim prd_alpha_A As String = key_mask.Substring(opt11 Mod 24, 1)
        Dim scroll_num As Integer = scroll_val
        Dim prd_alpha_B As String = key_mask.Substring(scroll_num, 1)

        Dim opt33 As Integer = 0
        For i As Integer = 0 To uid.Length - 1
            opt33 = opt33 + CInt(uid.Substring(i, 1))
        Next
        For i As Integer = 0 To serial_no.Length - 1
            opt33 = opt33 + CInt(serial_no.Substring(i, 1))
        Next
        Dim prd_alpha_C As String = key_mask.Substring(opt33 Mod 24, 1)

        ' D's index has no Mod: with a type from 0 to 4 it ranges from 0 to 22, inside the
        ' 24-character mask, while a larger type makes Substring throw.
        Dim opt14 As Integer = (9 - CInt(uid.Substring(uid.Length - 1, 1))) + (9 - CInt(serial_no.Substring(serial_no.Length - 1, 1))) + CInt(product_type)
        Dim prd_alpha_D As String = key_mask.Substring(opt14, 1)

        ' IndexOf finds the first occurrence, so these positions equal the indexes used above only
        ' when the mask has no repeated letters.
        Dim opt15 As Integer = key_mask.IndexOf(prd_alpha_A) + key_mask.IndexOf(prd_alpha_B) + key_mask.IndexOf(prd_alpha_C) + key_mask.IndexOf(prd_alpha_D)
        Dim prd_alpha_E As String = key_mask.Substring(opt15 Mod 24, 1)
        Return prd_alpha_A & prd_alpha_B & prd_alpha_C & prd_alpha_D & prd_alpha_E

    End Function

    ''' <summary>
    ''' 文字列デコード処理
    ''' </summary>
    ''' <param name="str">文字列</param>
    ''' <param name="offset_val">オフセット数</param>
    ''' <returns>デコード後文字列</returns>
    ''' <remarks></remarks>
    Private Shared Function GetOffsetDecodeStr(ByVal str As String, ByVal offset_val As Integer) As String
        ' Each character must be a digit. Even positions subtract the offset and odd positions add
        ' it, wrapping within 0 to 9. GetOffsetEncodeStr does the opposite, so for offsets from 0
        ' to 9 each function undoes the other. Example: "0909" with offset 3 gives "7272".
        Dim sb As New StringBuilder
        For i As Integer = 0 To str.Length - 1
            Dim tmp As Integer = CInt(str.Substring(i, 1))
            If i Mod 2 = 0 Then
                tmp = tmp - offset_val
                If tmp < 0 Then
                    tmp = tmp + 10
                End If
            Else
                tmp = tmp + offset_val
                If tmp >= 10 Then
                    tmp = tmp - 10
                End If
            End If
            Dim tmp_str As String = tmp
            sb.Append(tmp_str.Substring(tmp_str.Length - 1, 1))
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' 文字列シャッフルデコード処理
    ''' </summary>
    ''' <param name="src">文字列</param>
    ''' <param name="shuffle_val">シャッフル数</param>
    ''' <returns>シャッフルデコードされた文字列</returns>
    ''' <remarks></remarks>
    Private Shared Function GetShuffleDecode(ByVal src As String, ByVal shuffle_val As Integer) As String
        ' Output character i is taken from src at the position where the base table's i-th letter
        ' appears in the native permutation for shuffle_val. Example with a three-letter base
        ' "abc" and permutation "cab": src "XYZ" becomes "YZX".
        Dim shuffle_str As String = "あいうえおかきくけこさしすせそたちつてと"


        Dim shuffletxt As StringBuilder = New StringBuilder()
        getStr1(shuffletxt, New StringBuilder(m_fdate.ToString()), m_fsize, shuffle_val)
        Dim str As String = shuffletxt.ToString()


        ' When src is shorter than the 20-letter base, trailing base letters are removed from both
        ' the base and the permutation until the lengths match; a 17-digit input therefore uses
        ' only the first 17 base letters. A longer src is not trimmed, and only 20 characters come
        ' out.
        Do While (src.Length < shuffle_str.Length)
            Dim tmp_str As String = shuffle_str.Substring(shuffle_str.Length - 1, 1)
            str = str.Replace(tmp_str, "")
            shuffle_str = shuffle_str.Substring(0, shuffle_str.Length - 1)
        Loop

        Dim sb As New StringBuilder
        For i As Integer = 0 To str.Length - 1
            Dim tmp_str As String = shuffle_str.Substring(i, 1)
            Dim tmp_scrambled_pos As Integer = str.IndexOf(shuffle_str.Substring(i, 1))
            sb.Append(src.Substring(tmp_scrambled_pos, 1))
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Same algorithm as GetShuffleDecode, but the native permutation must be one of the ten
    ''' strings GetShuffleEncodeStr uses for digits 0 to 9. Otherwise its Shift_JIS bytes go to
    ''' err_ref as hex and Nothing is returned. Only membership in the list is checked, not that the
    ''' string belongs to shuffle_val. Exceptions are rethrown as a new Exception carrying just the
    ''' message.
    ''' </summary>
    Private Shared Function GetShuffleDecode_Rev0005(ByVal src As String, ByVal shuffle_val As Integer, ByRef err_ref As String) As String
        Dim msg As New StringBuilder

        Try

            Dim shuffle_str As String = "あいうえおかきくけこさしすせそたちつてと"

            Dim shuffletxt As StringBuilder = New StringBuilder()
            getStr1(shuffletxt, New StringBuilder(m_fdate.ToString()), m_fsize, shuffle_val)
            Dim str As String = shuffletxt.ToString()


            Select Case str
                Case "てあかそおくしちさうとこせきいたけすつえ", _
                    "うそいあけかえたこきおちしつすせくさとて", _
                    "おけかつすあせとくさしいうたこそきてちえ", _
                    "つすおせくこきちとあえけかうたそてさしい", _
                    "かういきつさしけおくこてせすあとちえたそ", _
                    "こくさとてうそたおせかちえけしあきすいつ", _
                    "きしあてうちこえいつくおせすそたかとけさ", _
                    "えいそこうさきおつしあてかすくせたとちけ", _
                    "さうたあそすくせこちとてかけえいきおつし", _
                    "こかすいくてちおあきさつそけえとしたせう"

                Case Else
                    Dim bytes() As Byte = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(str)
                    err_ref = BitConverter.ToString(bytes).Replace("-", "")
                    Return Nothing
            End Select

            Do While (src.Length < shuffle_str.Length)
                Dim tmp_str As String = shuffle_str.Substring(shuffle_str.Length - 1, 1)
                str = str.Replace(tmp_str, "")
                shuffle_str = shuffle_str.Substring(0, shuffle_str.Length - 1)
            Loop

            For i As Integer = 0 To str.Length - 1
                Dim tmp_str As String = shuffle_str.Substring(i, 1)
                Dim tmp_scrambled_pos As Integer = str.IndexOf(shuffle_str.Substring(i, 1))
                msg.Append(src.Substring(tmp_scrambled_pos, 1))
            Next

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return msg.ToString()
    End Function

    ' メソッドを切り替える関数
    Public Shared Function CheckLicenseCode(ByVal license_code As String) As Boolean
        Return _CheckLicenseCode(license_code)

    End Function

    ''' <summary>
    ''' ライセンスコード判定処理
    ''' </summary>
    ''' <param name="license_code">ライセンスコード文字列</param>
    ''' <returns>True:ライセンスコード認証正常 False:認証NG</returns>
    ''' <remarks></remarks>
    Private Shared Function _CheckLicenseCode(ByVal license_code As String) As Boolean

        ' Decoded licence data must split into seven fields, and only the first three are
        ' validated: a 4-character id, a parsable date and an option digit from 0 to 4. Exceptions
        ' from _GetLicenseData, such as for a code shorter than two characters, also give False.
        Try
            '文字を崩してライセンス情報ひとそろいに
            Dim license_data As String = GetLicenseData(license_code)

            If license_data Is Nothing Then
                Return False
            End If

            Dim arrayData() As String = license_data.Split(","c)

            ' 7文字で分解できなかったらエラー
            If arrayData.Length <> 7 Then
                Return False
            End If

            Dim uid As String = arrayData(0)
            Dim license_date As String = arrayData(1)
            Dim option_no As String = arrayData(2)
            Dim max_user As String = arrayData(3)
            Dim max_animal As String = arrayData(4)
            Dim free As String = arrayData(5)
            Dim insurance As String = arrayData(6)

            ' マハロキーが4桁でなかったらエラー
            If uid.Length <> 4 Then
                Return False
            End If

            ' ライセンス期間が length<6にする予定
            If Not IsDate(license_date) Then
                Return False
            End If

            ' オプション番号が1桁でなかったらエラー
            If option_no.Length <> 1 Then
                Return False
            End If
            If CInt(option_no) < 0 OrElse CInt(option_no) > 4 Then
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

        ' ここまで来てエラーがなければTrueを返す
        Return True
    End Function

    'メソッドを切り替える関数
    Public Shared Function GetLicenseData(ByVal license_code As String) As String
        Return _GetLicenseData(license_code)
    End Function

    ''' <summary>
    ''' Decoding peels layers off in reverse order. After the hyphens and two leading characters go,
    ''' 20 digits remain; the first is the offset, the other 19 are offset-decoded and their last
    ''' dropped. Three shuffle rounds follow, each first removing its selector digit from the end,
    ''' so they decode 17, 16 and 15 digits. The final digit is the rotation, leaving 14 data digits
    ''' split 4/4/1/1/2/1/1.
    ''' </summary>
    Private Shared Function _GetLicenseData(ByVal license_code As String) As String

        ' ライセンスコードから、ライセンス種類部分を除く
        Dim ref_license As String = license_code.Substring(1, 1)

        ' ライセンスコードから「-」及び先頭文字（ライセンス種類）を除く
        Dim tmp As String = license_code.Replace("-", "").Substring(2)

        ' The text after the two leading characters, hyphens removed, must be numeric and exactly
        ' 20 characters long; anything else returns Nothing.
        If Not IsNumeric(tmp) Then
            Return Nothing
        ElseIf tmp.Length <> 20 Then
            Return Nothing
        End If

        ' 先頭桁（オフセット用シフト数）を除く
        Dim shuffle_val_3 As String = tmp
        Dim offset_val As Integer = tmp.Substring(0, 1)
        tmp = tmp.Substring(1)

        ' オフセット数の分シフトする
        tmp = GetOffsetDecodeStr(tmp, offset_val)

        ' 末尾桁を除く
        tmp = tmp.Substring(0, tmp.Length - 1)

        ' 末尾桁（シャッフルシフト数）を除く
        Dim shuffle_val_2 As String = tmp
        Dim shuffle_val As Integer = tmp.Substring(tmp.Length - 1, 1)
        tmp = tmp.Substring(0, tmp.Length - 1)

        ' スクランブルデコードする
        tmp = GetShuffleDecode(tmp, shuffle_val)

        ' 末尾桁（シャッフルシフト数）を除く
        Dim shuffle_val_1 As Integer = tmp.Substring(tmp.Length - 1, 1)
        tmp = tmp.Substring(0, tmp.Length - 1)

        ' シャッフルシフト数の桁分スクランブルデコードする
        tmp = GetShuffleDecode(tmp, shuffle_val_1)

        ' 末尾桁（シャッフルシフト数）を除く
        Dim shuffle_val_0 As Integer = tmp.Substring(tmp.Length - 1, 1)
        tmp = tmp.Substring(0, tmp.Length - 1)

        ' シャッフルシフト数の桁分スクランブルデコードする
        tmp = GetShuffleDecode(tmp, shuffle_val_0)

        ' 末尾桁（スクロールシフト数）を除く
        Dim scroll_val As Integer = tmp.Substring(tmp.Length - 1, 1)
        tmp = tmp.Substring(0, tmp.Length - 1)

        ' スクロールシフト数の桁分スクロールする
        tmp = tmp.Substring(tmp.Length - scroll_val) & tmp.Substring(0, tmp.Length - scroll_val)

        ' 順番に切り分ける
        Dim uid As String = tmp.Substring(0, 4)
        ' The four date digits count days from the base date fixed in GetDateFromDays, so values
        ' from 0000 to 9999 are possible; for example, 0365 gives the date 365 days after the
        ' base.
        Dim license_date As Integer = tmp.Substring(4, 4)
        Dim option_no As String = tmp.Substring(8, 1)
        Dim max_user As String = tmp.Substring(9, 1)
        Dim max_animal As String = tmp.Substring(10, 2)
        Dim free As String = tmp.Substring(12, 1)
        Dim inshurance As String = tmp.Substring(13, 1)

        Dim NewMahahalo44 As Integer = 0
        For i As Integer = 0 To shuffle_val_3.Length - 1
            NewMahahalo44 += CInt(shuffle_val_3.Substring(i, 1))
        Next

        ' チェックデジットが一致しているか？
        If ref_license <> RefLicense.Substring(NewMahahalo44 Mod 24, 1) Then
            Return Nothing

        ElseIf offset_val <> GetCheckDigit(shuffle_val_2) Then
            Return Nothing

        ElseIf scroll_val <> GetCheckDigit(tmp) Then
            Return Nothing

        End If

        ' The date becomes yyyy/MM/dd text, which _CheckLicenseCode then tests with IsDate.
        Return String.Format("{0},{1},{2},{3},{4},{5},{6}", uid, GetDateFromDays(license_date), option_no, max_user, max_animal, free, inshurance)

    End Function

    ''' <summary>
    ''' 2010/01/01からの日数をDate形式に変換する
    ''' </summary>
    ''' <param name="days">2010/01/01からの日数</param>
    ''' <returns>日付文字列</returns>
    ''' <remarks></remarks>
    Private Shared Function GetDateFromDays(ByVal days As Integer) As String

        ' Adds the day count to the fixed base date; negative counts would give earlier dates, and
        ' the result is formatted yyyy/MM/dd.
        Dim dt As Date = CDate("2010/01/01").AddDays(days)

        Return dt.ToString("yyyy/MM/dd")

    End Function

    ' メソッドを切り替える関数
    Public Shared Function GetOptCodeEncode(ByVal str1 As String, ByVal str2 As String) As String
        Return _GetOptCodeEncode(str1, str2)
    End Function

    ''' <summary>
    ''' Builds an option code from an option number and a 4-digit serial. The digits are the
    ''' serial's complement to 10000 and the last two digits of three times the digit sum. A check
    ''' digit drives a shuffle and an offset shift, and two mask letters go in front, giving
    ''' "LL-dddd-dddd" from the first eight digits.
    ''' </summary>
    Private Shared Function _GetOptCodeEncode(ByVal opt_no As String, ByVal serial_no As String) As String

        Dim MahaloKey39 As String = CStr(10000 - CInt(serial_no))
        Dim MahaloKey40 As String
        Dim digit_sum As Integer
        Dim tmp As String

        ' タイプ（opt_no)を足しこむ
        For i As Integer = 0 To opt_no.Length - 1
            digit_sum += CInt(opt_no.Substring(i, 1))
        Next

        ' １１コードを足しこむ
        For i As Integer = 0 To MahaloKey39.Length - 1
            digit_sum += CInt(MahaloKey39.Substring(i, 1))
        Next
        MahaloKey40 = CStr(digit_sum * 3)
        ' Substring needs at least two digits, so a digit sum of 3 or less (a product under 10)
        ' makes it throw.
        MahaloKey40 = MahaloKey40.Substring(MahaloKey40.Length - 2, 2)

        ' Example: opt_no "1" with serial "1234" gives 8766; the digit sum 1 + 8 + 7 + 6 + 6 = 28
        ' times 3 is 84, so tmp is "1876684". Its check digit is 6: even positions 1 + 7 + 6 + 4 =
        ' 18, odd positions 8 + 6 + 8 = 22, and 22 × 3 + 18 = 84.
        tmp = opt_no & MahaloKey39 & MahaloKey40

        ' チェックデジットを作成する
        Dim check_digit As Integer = GetCheckDigit(tmp)

        ' チェックデジットでスクランブルシフト
        tmp = GetShuffleEncodeStr(tmp, check_digit)

        ' チェックデジットでオフセットシフト
        tmp = GetOffsetEncodeStr(tmp, check_digit)

        ' 先頭にチェックデジットを追加する
        tmp = check_digit & tmp

        ' The check digit leads the digit string. The whole string's numeric value Mod 24 selects
        ' the first letter and the serial Mod 24 selects the second; only the first eight digits
        ' appear in the result.
        Dim __tmp As String = tmp

        Dim tmp1 As String = RefOpt.Substring(CInt(__tmp) Mod 24, 1)
        Dim tmp2 As String = RefOpt.Substring(CInt(serial_no) Mod 24, 1)

        Return tmp1 & tmp2 & "-" & __tmp.Substring(0, 4) & "-" & __tmp.Substring(4, 4)

    End Function

    ''' <summary>
    ''' 文字列を指定したシフト数でシフト
    ''' </summary>
    ''' <param name="src">文字列</param>
    ''' <param name="shuffle_val">シフト数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetShuffleEncodeStr(ByVal src As String, ByVal shuffle_val As Integer) As String
        ' For each letter of the digit's permutation, its position in the base table picks the
        ' next character of src. Positions at or beyond src's length are skipped, so shorter
        ' inputs use only the first base letters, matching the trimming in GetShuffleDecode. A
        ' digit outside 0 to 9 returns Nothing. Example with base "abc" and permutation "cab":
        ' "YZX" encodes back to "XYZ".
        Dim shuffle_str As String = "あいうえおかきくけこさしすせそたちつてと"
        Dim dst_str As String = ""

        Select Case shuffle_val
            Case 0
                dst_str = "てあかそおくしちさうとこせきいたけすつえ"
            Case 1
                dst_str = "うそいあけかえたこきおちしつすせくさとて"
            Case 2
                dst_str = "おけかつすあせとくさしいうたこそきてちえ"
            Case 3
                dst_str = "つすおせくこきちとあえけかうたそてさしい"
            Case 4
                dst_str = "かういきつさしけおくこてせすあとちえたそ"
            Case 5
                dst_str = "こくさとてうそたおせかちえけしあきすいつ"
            Case 6
                dst_str = "きしあてうちこえいつくおせすそたかとけさ"
            Case 7
                dst_str = "えいそこうさきおつしあてかすくせたとちけ"
            Case 8
                dst_str = "さうたあそすくせこちとてかけえいきおつし"
            Case 9
                dst_str = "こかすいくてちおあきさつそけえとしたせう"
            Case Else
                Return Nothing
        End Select

        Dim sb As New StringBuilder
        For i As Integer = 0 To shuffle_str.Length - 1
            Dim dst_index As Integer = shuffle_str.IndexOf(dst_str.Substring(i, 1))
            If 0 <= dst_index AndAlso dst_index < src.Length Then
                Dim dst_char As String = src.Substring(dst_index, 1)
                sb.Append(src.Substring(dst_index, 1))
            End If
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' 文字列のオフセットシフトする
    ''' </summary>
    ''' <param name="src">文字列</param>
    ''' <param name="offset_val">シフト数</param>
    ''' <returns>オフセットシフトされた文字列</returns>
    ''' <remarks></remarks>
    Private Shared Function GetOffsetEncodeStr(ByVal src As String, ByVal offset_val As Integer) As String
        ' Even positions add the offset and odd positions subtract it, wrapping within 0 to 9, and
        ' a non-digit character returns Nothing instead of throwing. Example: "7272" with offset 3
        ' gives "0909".
        Dim sb As New StringBuilder
        Try
            For i As Integer = 0 To src.Length - 1
                Dim tmp As Integer = CInt(src.Substring(i, 1))
                If i Mod 2 = 0 Then
                    tmp = tmp + offset_val
                    If tmp >= 10 Then
                        tmp = tmp - 10
                    End If
                Else
                    tmp = tmp - offset_val
                    If tmp < 0 Then
                        tmp = tmp + 10
                    End If
                End If
                Dim tmp_str As String = tmp
                sb.Append(tmp_str.Substring(tmp_str.Length - 1, 1))
            Next
        Catch ex As Exception
            Return Nothing
        End Try
        Return sb.ToString
    End Function
#End Region

#Region "Methods-Private"
    Friend Shared Sub SetSrvPcNameShareFolderName()
        _SetSrvPcNameShareFolderName()
    End Sub

    ''' <summary>
    ''' Network Setting "S" stores a mapped drive letter, which WNetGetConnection turns into a UNC
    ''' path, while "A" stores the UNC path itself. Any other value leaves an empty server name and
    ''' the default share name. Example: "\\host\data" yields the share "data" and the server
    ''' "host".
    ''' </summary>
    Private Shared Sub _SetSrvPcNameShareFolderName()
        'レジストリから移動先を取得
        'Network Setting A:アドインから起動中 S:設定から変更中
        Dim srv_pc_name As String = ""
        Dim shareFolderName As String = "PetCrewKarte7"

        Select Case Common.GetRegValue("System", REG_NAME_NETWORK_SETTING, "")
            Case "S"
                Dim network_path As String = GetRemotePath(Common.GetRegValue("System", "Network Path", "").TrimEnd("\"c))
                shareFolderName = GetShareName(network_path)
                ' Substring(2) drops the leading "\\", so the first segment of the split is the
                ' server.
                Dim splited() As String = network_path.Substring(2).Split("\"c)
                srv_pc_name = splited(0)
            Case "A"
                Dim network_path As String = Common.GetRegValue("System", "Network Path", "")
                shareFolderName = GetShareName(network_path)
                srv_pc_name = GetPcName(network_path, shareFolderName)
        End Select

        ''IPに変換
        Dim d As Net.IPAddress = Nothing
        If Net.IPAddress.TryParse(srv_pc_name, d) Then
            srv_pc_name = d.ToString
        End If

        ' Both results pass through the setters, so the IP normalisation runs once more there.
        SetServerName = srv_pc_name
        SetShareFolderName = shareFolderName

    End Sub

    ''' <summary>
    ''' Calls the ANSI network API with a 1024-character buffer of NULs and returns the text before
    ''' the first NUL. If the drive is not a network connection, the buffer stays NULs and an empty
    ''' string comes back.
    ''' </summary>
    Private Shared Function GetRemotePath(ByVal drive_letter As String) As String

        Dim network_path As String = New String(ChrW(0), 1024)        ' ローカルドライブに接続しているネットワークドライブのUNCパス
        Dim path_length As Integer = 1024                               ' パスの文字数

        WNetGetConnection(drive_letter, network_path, path_length)

        Return network_path.Substring(0, network_path.IndexOf(ChrW(0)))

    End Function

    ''' <summary>
    ''' Takes the text after the last backslash once any trailing one is removed, and paths shorter
    ''' than five characters return "". Example: "\\host\data\" gives "data".
    ''' </summary>
    Private Shared Function GetShareName(ByVal network_path As String) As String

        Dim shareFolderName As String = ""

        network_path = network_path.TrimEnd("\"c)

        If network_path.Length >= 5 Then

            shareFolderName = network_path.Substring(network_path.LastIndexOf("\"c)).Trim("\"c)   '共有名の取得

        End If

        Return shareFolderName

    End Function

    ''' <summary>
    ''' Returns what precedes the last occurrence of the share name, without surrounding
    ''' backslashes, normalised when it parses as an IP address. Example: "\\host\data" with the
    ''' share "data" gives "host".
    ''' </summary>
    Private Shared Function GetPcName(ByVal network_path As String, ByVal sharename As String) As String

        Dim pcname As String = ""

        network_path = network_path.TrimEnd("\"c)
        If network_path.Length >= 5 Then

            pcname = network_path.Substring(0, network_path.LastIndexOf(sharename)).Trim("\"c)   'PC名の取得
            Dim d As Net.IPAddress = Nothing
            If Net.IPAddress.TryParse(pcname, d) Then
                pcname = d.ToString
            End If
        End If

        Return pcname

    End Function

    Public Shared Function GetSystemLicenseCheckResult() As String()
        Return _GetSystemLicenseCheckResult()
    End Function

    ' 2016/02/17 CRP-140 規約条項違反を避けるため、WCF面ライセンスチェックタイプをSystem情報から読込に変更
    Private Shared Function _GetSystemLicenseCheckResult() As String()

        ' WCF面：手動ライセンス認証用、前回のライセンス認証結果とライセンス認証時刻を返す処理
        ' 　　　　[0]認証確認結果 [1]認証確認時刻 [2]失効日
        ' Selrerix.TerminateDateの失効日はライセンスとタスクでは件数が違うことがあるため使用できない

        Using adp As New SqlDataAdapter("SELECT * FROM " & MST_SYSTEM, CONNECTION_STRING_USER)

            ' Fill and the product-code column read sit outside the Try, so a connection failure
            ' or an empty table reaches the caller as an exception; errors after that point return
            ' {"False", "", ""}.
            Dim tbl As New DataTable
            adp.Fill(tbl)
            ' 製品版失効日フィールドチェック
            Dim dbLicenseType As Boolean
            ' A non-empty product code column selects the product expiry column, and otherwise the
            ' trial one is used; the no-dongle column is never reported here.
            If IsDBNull(tbl.Rows(0)("system_製品版プロダクト")) Then
                dbLicenseType = False
            Else
                If CStr(tbl.Rows(0)("system_製品版プロダクト")) = "" Then
                    dbLicenseType = False
                Else
                    dbLicenseType = True
                End If
            End If


            Dim ter_datefld As String
            If dbLicenseType Then
                ter_datefld = "system_製品版期限日"
            Else
                ter_datefld = "system_体験版期限日"
            End If

            Try

                ' The result column is returned as its text conversion, and both dates are
                ' returned decrypted, or as "" when the column is null.
                Dim result As String = tbl.Rows(0)("system_ライセンス認証結果")

                Dim authDate As String = ""
                If Not IsDBNull(tbl.Rows(0)("system_ライセンス認証日時")) Then
                    authDate = Crypto.DecryptString(tbl.Rows(0)("system_ライセンス認証日時"), PW_CRYPT)
                End If

                Dim terminateDate As String = ""
                If Not IsDBNull(tbl.Rows(0)(ter_datefld)) Then
                    terminateDate = Crypto.DecryptString(tbl.Rows(0)(ter_datefld), PW_CRYPT)
                End If

                Return {result, authDate, terminateDate}
            Catch ex As Exception
                Return {"False", "", ""}
            End Try
        End Using
    End Function

    Public Shared Function GetTerminateDate_NoDongle() As String
        Return _GetTerminateDate_NoDongle()
    End Function

    ''' <summary>
    ''' Switches the shared slot fields to the no-dongle slot and runs LoadRunRestDate, which
    ''' initialises or rewrites all three stores as a side effect. It then returns today plus the
    ''' remaining days. Example: 12 days left gives the date 12 days from today, and an expired slot
    ''' gives a past date.
    ''' </summary>
    Private Shared Function _GetTerminateDate_NoDongle() As String
        ' 動作日数の取得( ドングル有りの製品版起動キー(0)　ドングルキーなし製品版(1)　体験版起動キー(2) 0:タイプ判断無効    
        is_trial = False
        m_reg_valname = REG_VAL_NODONGLE
        m_db_fldname = "system_キーなし期限日"
        m_tmpfile_name = TMP_NODONGLE

        Dim Today2 As Date = Today
        m_runRestDate = LoadRunRestDate(Today2.ToString("yyyy/MM/dd"))
        Today2 = Today.AddDays(m_runRestDate)
        Return Today2.ToString("yyyy/MM/dd")
    End Function

    ' 共通管理メニュー用処理
    ' 有効期限再計算
    Public Shared Function SetTerminateDate(ByVal chk_type As CheckType, ByVal terminateDate As String) As Boolean
        ' 最終チェック日付はロード時になっているため更新する
        ' 起動できる状態でフィールド、レジストリ、テンポラリが無効だった場合に残日数が常に０日の初期化される
        Return _SetTerminateDate(chk_type, terminateDate)
    End Function
    ''' <summary>
    ''' Maps the type to its storage names without touching the shared slot fields; ClientPC matches
    ''' no case and passes empty names on.
    ''' </summary>
    Private Shared Function _SetTerminateDate(ByVal chk_type As CheckType, ByVal terminateDate As String) As Boolean
        Dim reg_valname As String = ""
        Dim db_fldname As String = ""
        Dim tmp_filename As String = ""
        Select Case chk_type
            Case CheckType.Trial                ' モード 0
                reg_valname = REG_VAL_TRIAL
                tmp_filename = TMP_TRIAL
                db_fldname = "system_体験版期限日"


            Case CheckType.Product              ' モード 1
                reg_valname = REG_VAL_PRODUCT
                tmp_filename = TMP_PRODUCT
                db_fldname = "system_製品版期限日"

            Case CheckType.Product_NoDongle     ' モード 2
                reg_valname = REG_VAL_NODONGLE
                tmp_filename = TMP_NODONGLE
                db_fldname = "system_キーなし期限日"

        End Select

        Return SetExpirationDate(terminateDate, reg_valname, db_fldname, tmp_filename)
    End Function

    ' 期限を更新する
    Private Shared Function SetExpirationDate(ByVal terminateDate As String, ByVal reg_valname As String, ByVal db_fldname As String, ByVal tmp_filename As String) As Boolean

        ' The registry is written first and unconditionally. A database failure returns False
        ' before the temp file is touched, which leaves the registry and database copies holding
        ' different dates.
        Dim reg_str As String = Crypto.EncryptString(terminateDate, PW_CRYPT)

        ' レジストリに登録
        Common.SetRegValue("System", reg_valname, reg_str)
        Dim db_str As String = Crypto.EncryptString(terminateDate, PW_CRYPT)
        Using db As New SqlConnection(CONNECTION_STRING_USER)
            Try
                Dim updsql As String = "UPDATE " & MST_SYSTEM & " SET " & db_fldname & " = @value;"
                Dim cmd As New SqlCommand(updsql, db)
                cmd.Parameters.AddWithValue("@value", db_str)
                db.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Return False
            End Try
        End Using
        Dim file_str As String = Crypto.EncryptString(terminateDate, PW_CRYPT)
        Dim tmp_filepath As String = Path.GetTempPath() & tmp_filename & ".tmp"
        Dim lastWriteTime As Date = Now
        Dim lastAccessTime As Date = Now
        If File.Exists(tmp_filepath) Then
            lastWriteTime = File.GetLastWriteTime(tmp_filepath)
            lastAccessTime = File.GetLastAccessTime(tmp_filepath)
        End If
        Try
            ' Deleting first lets WriteAllText create the hidden file anew, and the old timestamps
            ' are restored as in WriteTerminateDate; here, unlike there, a failure is reported as
            ' False.
            File.Delete(tmp_filepath)
            File.WriteAllText(tmp_filepath, file_str, Encoding.GetEncoding("shift_jis"))
            File.SetAttributes(tmp_filepath, FileAttributes.Hidden)
            File.SetLastWriteTime(tmp_filepath, lastWriteTime)
            File.SetLastAccessTime(tmp_filepath, lastAccessTime)
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    Public Shared Function GetTerminateDateFromRegAndTmp(ByVal chk_type As CheckType) As String
        Return _GetTerminateDateFromRegAndTmp(chk_type)
    End Function

    ' 共通管理情報一覧用にライセンス期限日を取得
    Private Shared Function _GetTerminateDateFromRegAndTmp(ByVal chk_type As CheckType) As String
        Dim reg_valname As String = ""
        Dim tmp_filename As String = ""

        Select Case chk_type
            Case CheckType.Trial                ' モード 0

                reg_valname = REG_VAL_TRIAL
                tmp_filename = TMP_TRIAL

            Case CheckType.Product              ' モード 1
                reg_valname = REG_VAL_PRODUCT
                tmp_filename = TMP_PRODUCT
            Case CheckType.Product_NoDongle     ' モード 2
                reg_valname = REG_VAL_NODONGLE
                tmp_filename = TMP_NODONGLE
        End Select
        Return GetTerminateDateByCheckType(chk_type, reg_valname, tmp_filename)
    End Function

    ''' <summary>
    ''' Reads only the registry and temp-file copies, leaving out the database, and keeps each one
    ''' only if it decrypts to a valid date. With both present the earlier date is returned, the
    ''' registry's on a tie. With one present that date is returned, and with none the result is "".
    ''' </summary>
    Private Shared Function GetTerminateDateByCheckType(ByVal chk_type As CheckType, ByVal reg_valname As String, ByVal tmp_filename As String) As String
        Dim date_reg As String = ""
        ' レジストリの値をデコード


        Dim base64reg As String = Common.GetRegValue("System", reg_valname, "")
        If base64reg Is Nothing OrElse base64reg = "" Then
            date_reg = ""
        Else
            Dim cryptReg As String = Crypto.DecryptString(base64reg, PW_CRYPT)
            If IsDate(cryptReg) Then
                date_reg = cryptReg
            Else
                date_reg = ""
            End If
        End If
        Dim date_tmp As String = ""
        ' テンポラリのファイル名を作成する
        Dim tmp_filepath As String = Path.GetTempPath() & tmp_filename & ".tmp"

        If My.Computer.FileSystem.FileExists(tmp_filepath) Then
            ' ReadAllText is not inside a Try, so an unreadable temp file throws to the caller.
            Dim base64File As String = IO.File.ReadAllText(tmp_filepath, Encoding.GetEncoding("shift_jis"))
            If base64File <> "" Then
                Dim cryptFile As String = Crypto.DecryptString(base64File, PW_CRYPT)
                If IsDate(cryptFile) Then
                    date_tmp = cryptFile
                Else
                    date_tmp = ""
                End If
            Else
                date_tmp = ""
            End If
        Else
            date_tmp = ""
        End If

        If Not date_reg = "" AndAlso Not date_tmp = "" Then
            Select Case Date.Compare(CDate(date_reg), CDate(date_tmp))
                Case -1     ' レジストリの方が前であった場合 レジストリの値を返す
                    Return date_reg
                Case 1      ' レジストリの方が後であった場合　テンポラリの値を返す
                    Return date_tmp
                Case Else   ' 同じであった場合　
                    Return date_reg
            End Select
        ElseIf date_reg = "" AndAlso date_tmp = "" Then
            ' 両方ともなかった場合
            Return ""
        ElseIf Not date_reg = "" Then
            Return date_reg
        Else
            Return date_tmp
        End If
    End Function

    ''' <summary>
    ''' LOGIN_USER_NAME, LOGIN_PW and PW_CRYPT call getStr3 on every read, with selector 1, 2 or 3
    ''' respectively, and nothing is cached.
    ''' </summary>
    Friend Shared ReadOnly Property LOGIN_USER_NAME() As String
        Get
            Dim d As New StringBuilder
            getStr3(d, New StringBuilder(m_fdate), m_fsize, 1)
            Return d.ToString
        End Get
    End Property

    Friend Shared ReadOnly Property LOGIN_PW() As String
        Get
            Dim d As New StringBuilder
            getStr3(d, New StringBuilder(m_fdate), m_fsize, 2)
            Return d.ToString
        End Get
    End Property
    ''' <summary>
    ''' Key passed to Crypto for every stored expiry date and authentication time, so the registry,
    ''' database and temp-file copies can only be read back with the same value.
    ''' </summary>
    Friend Shared ReadOnly Property PW_CRYPT() As String
        Get
            Dim d As New StringBuilder
            getStr3(d, New StringBuilder(m_fdate), m_fsize, 3)
            Return d.ToString
        End Get
    End Property

    ''' <summary>
    ''' Concatenates year, month, day, hour and minute without zero padding (month 3 gives "3", not
    ''' "03"), then appends the second minus one, so a time at second 0 ends in "-1". The time is
    ''' local.
    ''' </summary>
    Private Shared Function GetLastWriteDateNum(ByVal path As String) As String
        Dim last As Date = System.IO.File.GetLastWriteTime(path)
        Dim sb1 As New StringBuilder
        sb1.Append(CStr(last.Year))
        sb1.Append(CStr(last.Month))
        sb1.Append(CStr(last.Day))
        sb1.Append(CStr(last.Hour))
        sb1.Append(CStr(last.Minute))
        sb1.Append(CStr(last.Second - CInt("1")))
        Return sb1.ToString
    End Function
    ''' <summary>
    ''' Returns the file's length in bytes; FileInfo.Length throws when the file does not exist.
    ''' </summary>
    Private Shared Function GetFileSize(ByVal path As String) As Integer
        Dim file As New System.IO.FileInfo(path)
        Return file.Length
    End Function


    ''' <summary>
    ''' ClearCachedData makes TimeZoneInfo.Local re-read the system setting, so a change made while
    ''' the program runs is seen. Only the exact Id "Tokyo Standard Time" passes; any other zone
    ''' fails and shows a message naming both the current and the expected zone.
    ''' </summary>
    Private Shared Function CheckTimeZone() As Boolean
        Dim res As Boolean = False

        ' タイムゾーンデータを強制的に更新
        TimeZoneInfo.ClearCachedData()

        ' "Tokyo Standard Time" = "東京(GMT+09:00)" のタイムゾーン情報
        If TimeZoneInfo.Local.Id = "Tokyo Standard Time" Then
            ' 今の環境で動作していれば「東京(GMT+09:00)」という事です
            res = True
        Else
            res = False
            Dim localDisplayName As String = TimeZoneInfo.Local.DisplayName
            Dim tokyoDisplayName As String = TimeZoneInfo.FindSystemTimeZoneById("Tokyo Standard Time").DisplayName
            MessageBox.Show("Windowsの時刻設定(タイムゾーン)が日本以外 (" & localDisplayName & ") に設定されているため、プロダクトコードの認証が行えません。" & vbCrLf & _
                            "Windowsの「日付と時刻の調整」から、タイムゾーン """ & tokyoDisplayName & """ に設定してください。", _
                            "プロダクト認証エラー", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
        End If
        Return res
    End Function

#End Region

#Region "Methods-Public-Version-Support"

    Public Shared Function CheckLicenseCode(ByVal license_code As String, ByVal ver_arg As Integer) As Boolean

        Return _CheckLicenseCode(license_code, ver_arg)

    End Function

    ''' <summary>
    ''' Same validation as the unversioned overload; the only difference is that decoding uses the
    ''' shuffle tables selected by ver_arg.
    ''' </summary>
    Private Shared Function _CheckLicenseCode(ByVal license_code As String, ByVal ver_arg As Integer) As Boolean


        Try
            '文字を崩してライセンス情報ひとそろいに
            ' CheckLicenseCodeからver_argをもらう
            Dim license_data As String = _GetLicenseData(license_code, ver_arg)

            If license_data Is Nothing Then
                Return False
            End If

            Dim arrayData() As String = license_data.Split(","c)

            ' 7文字で分解できなかったらエラー
            If arrayData.Length <> 7 Then
                Return False
            End If

            Dim uid As String = arrayData(0)
            Dim license_date As String = arrayData(1)
            Dim option_no As String = arrayData(2)
            ' 2010/04/26 以降追加
            Dim max_user As String = arrayData(3)
            Dim max_animal As String = arrayData(4)
            Dim free As String = arrayData(5)
            Dim insurance As String = arrayData(6)

            ' シリアルナンバーが4桁でなかったらエラー
            If uid.Length <> 4 Then
                Return False
            End If

            ' ライセンス期間が length<6にする予定
            If Not IsDate(license_date) Then
                Return False
            End If

            ' オプション番号が1桁でなかったらエラー
            If option_no.Length <> 1 Then
                Return False
            End If
            If CInt(option_no) < 0 OrElse CInt(option_no) > 4 Then
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

        ' ここまで来てエラーがなければTrueを返す
        Return True
    End Function

    Public Shared Function GetLicenseData(ByVal license_code As String, ByVal ver_arg As Integer) As String

        Return _GetLicenseData(license_code, ver_arg)

    End Function

    ''' <summary>
    ''' Same layering as the unversioned _GetLicenseData, except each shuffle round uses the native
    ''' table chosen by ver_arg. An empty result from a shuffle round makes the next
    ''' Substring(Length - 1) throw. _CheckLicenseCode turns that into False, while GetLicenseData
    ''' lets it propagate.
    ''' </summary>
    Private Shared Function _GetLicenseData(ByVal license_code As String, ByVal ver_arg As Integer) As String
        ' ライセンスコードから、ライセンス種類部分を除く
        Dim ref_license As String = license_code.Substring(1, 1)

        ' ライセンスコードから「-」及び先頭文字（ライセンス種類）を除く
        Dim tmp As String = license_code.Replace("-", "").Substring(2)

        If Not IsNumeric(tmp) Then
            Return Nothing
            ' チェックテーブルが変わったので20文字に変更　2010/08/27
        ElseIf tmp.Length <> 20 Then
            Return Nothing
        End If

        ' 先頭桁（オフセット用シフト数）を除く
        Dim shuffle_val_3 As String = tmp
        Dim offset_val As Integer = tmp.Substring(0, 1)
        tmp = tmp.Substring(1)

        ' オフセット数の分シフトする
        tmp = GetOffsetDecodeStr(tmp, offset_val)

        ' 末尾桁を除く
        tmp = tmp.Substring(0, tmp.Length - 1)

        ' 末尾桁（シャッフルシフト数）を除く
        Dim shuffle_val_2 As String = tmp
        Dim shuffle_val As Integer = tmp.Substring(tmp.Length - 1, 1)
        tmp = tmp.Substring(0, tmp.Length - 1)

        ' スクランブルデコードする
        tmp = GetShuffleDecode(tmp, shuffle_val, ver_arg)
        ' 末尾桁（シャッフルシフト数）を除く
        Dim shuffle_val_1 As Integer = tmp.Substring(tmp.Length - 1, 1)
        tmp = tmp.Substring(0, tmp.Length - 1)

        ' シャッフルシフト数の桁分スクランブルデコードする
        tmp = GetShuffleDecode(tmp, shuffle_val_1, ver_arg)
        ' 末尾桁（シャッフルシフト数）を除く
        Dim shuffle_val_0 As Integer = tmp.Substring(tmp.Length - 1, 1)
        tmp = tmp.Substring(0, tmp.Length - 1)
        ' シャッフルシフト数の桁分スクランブルデコードする
        tmp = GetShuffleDecode(tmp, shuffle_val_0, ver_arg)

        ' 末尾桁（スクロールシフト数）を除く
        Dim scroll_val As Integer = tmp.Substring(tmp.Length - 1, 1)
        tmp = tmp.Substring(0, tmp.Length - 1)

        ' スクロールシフト数の桁分スクロールする
        tmp = tmp.Substring(tmp.Length - scroll_val) & tmp.Substring(0, tmp.Length - scroll_val)


        ' 順番に切り分ける ※ユーザー統合　2010/08/27

        Dim uid As String = tmp.Substring(0, 4)
        Dim license_date As Integer = tmp.Substring(4, 4)
        Dim option_no As String = tmp.Substring(8, 1)
        Dim max_user As String = tmp.Substring(9, 1)

        Dim max_animal As String = tmp.Substring(10, 2)
        Dim free As String = tmp.Substring(12, 1)
        Dim inshurance As String = tmp.Substring(13, 1)

        Dim NewMahahalo44 As Integer = 0
        For i As Integer = 0 To shuffle_val_3.Length - 1
            NewMahahalo44 += CInt(shuffle_val_3.Substring(i, 1))
        Next

        ' チェックデジットが一致しているか？
        If ref_license <> RefLicense.Substring(NewMahahalo44 Mod 24, 1) Then
            Return Nothing

        ElseIf offset_val <> GetCheckDigit(shuffle_val_2) Then
            Return Nothing

        ElseIf scroll_val <> GetCheckDigit(tmp) Then
            Return Nothing
        End If

        Return String.Format("{0},{1},{2},{3},{4},{5},{6}", uid, GetDateFromDays(license_date), option_no, max_user, max_animal, free, inshurance)         ' ユーザー統合によりmax_userを含める　2010/08/27

    End Function

    ''' <summary>
    ''' Unlike the two-argument version, a letter missing from the permutation or a position beyond
    ''' src clears the output and stops, and exceptions also yield "" instead of propagating.
    ''' </summary>
    Private Shared Function GetShuffleDecode(ByVal src As String, ByVal shuffle_val As Integer, ByVal ver_arg As Integer) As String
        Dim msg As New StringBuilder
        Try
            Dim shuffle_str As String = "あいうえおかきくけこさしすせそたちつてと"


            Dim shuffletxt As StringBuilder = New StringBuilder()
            getStr1_2(shuffletxt, New StringBuilder(m_fdate.ToString()), m_fsize, shuffle_val, ver_arg)
            Dim str As String = shuffletxt.ToString()

            Do While (src.Length < shuffle_str.Length)
                Dim tmp_str As String = shuffle_str.Substring(shuffle_str.Length - 1, 1)
                str = str.Replace(tmp_str, "")
                shuffle_str = shuffle_str.Substring(0, shuffle_str.Length - 1)
            Loop
            For i As Integer = 0 To str.Length - 1
                'チェックサムが文字列を越えたら処理を中断
                Dim tmp_str As String = shuffle_str.Substring(i, 1)
                Dim tmp_scrambled_pos As Integer = str.IndexOf(shuffle_str.Substring(i, 1))
                If tmp_scrambled_pos = -1 OrElse tmp_scrambled_pos >= src.Length Then
                    msg.Clear()
                    Exit For
                End If
                msg.Append(src.Substring(tmp_scrambled_pos, 1))
            Next
        Catch ex As Exception
            msg.Clear()
        End Try
        Return msg.ToString()

    End Function
#End Region

#Region "Methods-Private-Version-Support"

    Public Shared Function GetOptDecode(ByVal opt_code As String) As String()
        Return _GetOptDecode(opt_code)
    End Function
    ''' <summary>
    ''' Option codes hold two leading letters and 16 digits once hyphens are removed, and the first
    ''' digit is both offset and shuffle selector for the other 15. Those decode to a 4-digit user
    ''' key, a 4-digit value whose complement to 10000 is returned, 2 digits of maximum users, 4 of
    ''' maximum animals and one spare. Any failed check or exception returns four empty strings.
    ''' </summary>
    Private Shared Function _GetOptDecode(ByVal opt_code As String) As String()

        Dim res() As String = {"", "", "", ""}

        ' オプション項目で「共通管理ID(UID)、オプション１番値、最大端末数、最大指名数」を取得する

        ' 1.未入力の場合は実行をここで終了
        If opt_code = "" Then
            Return {"", "", "", ""}
        ElseIf opt_code.Replace("-", "").Length <> 18 Then
            Return {"", "", "", ""}
        End If

        ' 2.値の取得
        Try


            ' 3.キーマスク取得
            Dim ref_opt As String = opt_code.Substring(0, 2)
            ' 4.数値以外が入力 又は 桁数が異なる場合はエラー
            Dim str1 As String = opt_code.Replace("-", "").Substring(2)
            If Not IsNumeric(str1) Then
                Return {"", "", "", ""}

            ElseIf str1.Length <> 16 Then
                Return {"", "", "", ""}
            End If

            ' 5.先頭桁（オフセット用シフト数）を除く
            Dim tmp_offset As Integer = CInt(str1.Substring(0, 1))

            str1 = str1.Substring(1)


            ' 6.オフセット数の分シフトする
            str1 = GetOffsetDecodeStr(str1, tmp_offset)

            ' 8.スクランブルデコードする

            str1 = GetShuffleDecode(str1, tmp_offset)

            Dim str99 As String = str1

            ' 9.→１）共通管理ID(UID)取得
            Dim UserKey As String = str99.Substring(0, 4)
            ' → ２）オプション１番値取得　タイプは５桁目を取得する
            Dim OptMaster As String = str99.Substring(4, 4)
            ' Example: "8766" gives 10000 − 8766 = 1234.
            Dim Key05 As Integer = 10000 - CInt(OptMaster)
            ' → ３）最大端末数取得
            Dim MaxUser As String = str99.Substring(8, 2)
            ' → ４）最大指名数取得
            Dim MaxAnimal As String = str99.Substring(10, 4)
            ' 4.5.は使用していないため無効

            Dim FutureUse As String = str99.Substring(14, 1)

            ' 6.チェックデジッドのチェックを行う
            ' チェックデジットを作成しシフト数と比較する

            Dim CheckDigit As Integer = GetCheckDigit(str99)

            ' The check digit is taken over all 15 decoded digits and must equal the leading
            ' digit.
            If tmp_offset <> CheckDigit Then
                Return {"", "", "", ""}
            End If

            ' 7.キーマスクの検証を行う

            ' ③→１）で算出したUID（共通管理側UID)と１０００ｰ(シフト数）+キーマスク取り出し

            Dim match_primary_uid As String = RefOpt.Substring(CInt(CLng(str99) Mod 24), 1)

            ' ③→２）で取得したライセンスデジットから算出したUIDより、キーマスク
            Dim match_check_uid As String = RefOpt.Substring((Key05 + tmp_offset) Mod 24, 1)

            ' 比較

            If ref_opt <> (match_primary_uid & match_check_uid) Then
                Return {"", "", "", ""}
            End If


            ' Key05 becomes text here without padding, so 1234 stays "1234" while 987 (from
            ' "9013") comes out as "987".
            res = New List(Of String) From {UserKey, Key05, MaxUser, MaxAnimal}.ToArray()     ' 2010/08/27　ユーザー統合によりMaxUserを含める

        Catch ex As Exception
        End Try


        Return res


    End Function

    Public Shared Function GetOptCodeEncode2(ByVal str1 As String, ByVal str2 As String) As String

        Return _GetOptCode2_Encode(str1, str2)

    End Function

    ''' <summary>
    ''' Produces "LL-dddd-dddd-dddd-dddd". Three 4-digit parts come from the serial times the
    ''' option's multipliers, a fourth from their per-position digit sums, and two mask letters
    ''' lead. Any exception, such as a product with fewer than four digits, returns "".
    ''' </summary>
    Private Shared Function _GetOptCode2_Encode(ByVal opt_no As String, ByVal serial_no As String) As String
        Dim res_str As String = ""
        Try
            ' オーナーチェックもオプションチェックと共通にした 2010/09/02

            ' 定数取得（ジェネレイター示す）
            Dim VariableAlfa As String()
            VariableAlfa = GetVariable(opt_no)

            Dim A99 As Decimal = CDec(VariableAlfa(0))
            Dim B99 As Decimal = CDec(VariableAlfa(1))
            Dim C99 As Decimal = CDec(VariableAlfa(2))

            ' シリアル７ → シリアル * A99 の下4桁
            Dim Key07_1_tmp As String = Convert.ToInt32(Math.Round(CDec(serial_no) * A99, MidpointRounding.AwayFromZero)).ToString()

            ' Replacing "000" with three other digits keeps the part four characters long; "0000"
            ' becomes the replacement followed by "0".
            Dim Key07_1 As String = Key07_1_tmp.Substring(Key07_1_tmp.Length - 4, 4).Replace("000", "852")

            ' シリアル８ → シリアル * B99 の下4桁
            Dim Key08_1_tmp As String = Convert.ToInt32(Math.Round(CDec(serial_no) * B99, MidpointRounding.AwayFromZero)).ToString()

            Dim Key08_1 As String = Key08_1_tmp.Substring(Key08_1_tmp.Length - 4, 4).Replace("000", "961")

            ' シリアル９ → シリアル * C99 の下4桁
            Dim Key09_1_tmp As String = Convert.ToInt32(Math.Round(CDec(serial_no) * C99, MidpointRounding.AwayFromZero)).ToString()

            Dim Key09_1 As String = Key09_1_tmp.Substring(Key09_1_tmp.Length - 4, 4).Replace("000", "317")

            ' １０コード（チェックデジット整形）
            Dim Key10_1 As Integer = CInt(Key07_1.Substring(0, 1)) + CInt(Key08_1.Substring(0, 1)) + CInt(Key09_1.Substring(0, 1)) + 1
            Dim Key10_2 As Integer = CInt(Key07_1.Substring(1, 1)) + CInt(Key08_1.Substring(1, 1)) + CInt(Key09_1.Substring(1, 1)) + 3
            Dim Key10_3 As Integer = CInt(Key07_1.Substring(2, 1)) + CInt(Key08_1.Substring(2, 1)) + CInt(Key09_1.Substring(2, 1)) + 8
            Dim Key10_4 As Integer = CInt(Key07_1.Substring(3, 1)) + CInt(Key08_1.Substring(3, 1)) + CInt(Key09_1.Substring(3, 1)) + 5

            ' Each position adds the three parts' digits plus a fixed 1, 3, 8 or 5 and keeps the
            ' last digit. Example: 2715, 6664 and 7651 give 2+6+7+1 = 16, 7+6+6+3 = 22, 1+6+5+8 =
            ' 20 and 5+4+1+5 = 15, so "6205".
            Dim Key10_5 As String = (Key10_1 Mod 10).ToString() + (Key10_2 Mod 10).ToString() + (Key10_3 Mod 10).ToString() + (Key10_4 Mod 10).ToString() + ""

            ' Both operands are strings, so + concatenates them. In the example, the number
            ' 27156664 Mod 24 picks the first letter and 76516205 Mod 24 picks the second.
            Dim Key11_1 As String = RefOpt.Substring(CInt(Key07_1 + Key08_1) Mod 24, 1)
            Dim Key11_2 As String = RefOpt.Substring(CInt(Key09_1 + Key10_5) Mod 24, 1)

            res_str = Key11_1 & Key11_2 & "-" & Key07_1 & "-" & Key08_1 & "-" & Key09_1 & "-" & Key10_5

        Catch ex As Exception
        End Try

        Return res_str

    End Function

    ' シリアルナンバーを倍数するバージョンの取得
    Private Shared ReadOnly Property GetVariable(ByVal opt_no As String) As String()
        Get

            ' Multipliers for option numbers "2" to "10". Any other text, including "1", keeps 1.0
            ' for all three, so every part equals the serial's last four digits.
            Dim VariableAlfa As String() = {"1.0", "1.0", "1.0"}

            Select Case opt_no

                Case "2"
                    VariableAlfa = {"2.2", "5.4", "6.2"}

                Case "3"
                    VariableAlfa = {"3.5", "7.2", "4.8"}

                Case "4"
                    VariableAlfa = {"7.1", "5.3", "3.3"}

                Case "5"
                    VariableAlfa = {"9.7", "3.4", "7.4"}

                Case "6"
                    VariableAlfa = {"8.2", "3.1", "5.5"}

                Case "7"
                    VariableAlfa = {"6.9", "5.9", "8.0"}

                Case "8"
                    VariableAlfa = {"6.3", "7.7", "1.6"}

                Case "9"
                    VariableAlfa = {"4.7", "2.5", "5.0"}

                Case "10"
                    VariableAlfa = {"2.7", "3.6", "1.9"}


            End Select


            Return VariableAlfa
        End Get
    End Property
#End Region


End Class
