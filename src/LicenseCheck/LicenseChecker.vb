Option Explicit On

Imports Microsoft.Win32

Namespace LicenseCheck
Module LicenseChecker

#Region "Deklarationen"

    Public ConfigStringOne As String = Strings2.Decoder.G3psEOtHwJ(4284)
    Public ConfigStringTwo As String = Strings2.Decoder.G3psEOtHwJ(4292)
    Public ConfigStringThree As String = Strings2.Decoder.G3psEOtHwJ(4300)

    'RegKeys
    Private ValueName1 As String = Strings2.Decoder.G3psEOtHwJ(4308)
    Private ValueName2 As String = Strings2.Decoder.G3psEOtHwJ(4328)
    Private ValueName3 As String = Strings2.Decoder.G3psEOtHwJ(4348)
    Private ValueName4 As String = Strings2.Decoder.G3psEOtHwJ(4370)
    Private ValueName5 As String = Strings2.Decoder.G3psEOtHwJ(4406)
    Private ValueName6 As String = Strings2.Decoder.G3psEOtHwJ(4434)
    Private ValueName7 As String = Strings2.Decoder.G3psEOtHwJ(4468)
    Private ValueName8 As String = Strings2.Decoder.G3psEOtHwJ(4486)
    Private ValueName9 As String = Strings2.Decoder.G3psEOtHwJ(4514)
    Public ValueNames As String() = {ValueName1, ValueName2, ValueName3, ValueName4, ValueName5, ValueName6, ValueName7, ValueName8, ValueName9}

    'Öffnen des Pfades
    Public CurrentUserRoot As RegistryKey = Registry.CurrentUser

    'Sub
    Public TrialSubKey As String = Strings2.Decoder.G3psEOtHwJ(4536)

    'Name
    Public StatusValueName As String = Strings2.Decoder.G3psEOtHwJ(4622)

    'Sub
    Public RegistryBasePath As String = Strings2.Decoder.G3psEOtHwJ(4640)

    '< Dateien >
    Public ExtendedDataPath As String = AppInfo.AppPaths.ConfigRootPath & Strings2.Decoder.G3psEOtHwJ(4690)
    Public LicenseFilePath As String = AppInfo.AppPaths.ConfigRootPath & Strings2.Decoder.G3psEOtHwJ(4718)
    Public BackupFilePath As String = AppInfo.AppPaths.AssemblyDirectory & Strings2.Decoder.G3psEOtHwJ(3452) & AppInfo.AppPaths.AssemblyName & Strings2.Decoder.G3psEOtHwJ(4738)

    '<Sperre>
    Public IsOnline As Boolean = CheckInternetConnection()

#End Region

#Region "Licence Control"
    ''' <summary>
    ''' Prüfung auf Vorhandensein der Lizenzdatei
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' <remarks>Boolean</remarks>
    Public Function LicenseFileExists() As Boolean
        If IO.File.Exists(LicenseFilePath) = True Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Prüfung auf Internetverbindung
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' <remarks>Boolean</remarks>
    Private Function CheckInternetConnection() As Boolean
        Dim hosts() As String = New String() {Strings2.Decoder.G3psEOtHwJ(4750), Strings2.Decoder.G3psEOtHwJ(4780), Strings2.Decoder.G3psEOtHwJ(4810)}

        Try
            For Each host As String In hosts
                If My.Computer.Network.Ping(host, 1500) = True Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Lokale Prüfung und Auswertung
    ''' </summary>
    ''' <returns>True/False, Lizenzstatus</returns>
    ''' <remarks>LicenseChecker.LicenseState</remarks>
    Public Function GetLicenseStatus() As LicenseState
        Dim output As New LicenseState
        output.IsValid = False
        output.StatusCode = 2  '<ERROR>
        output.DaysLeft = 0

        Dim statusValue As Object = CurrentUserRoot.OpenSubKey(TrialSubKey).GetValue( _
            StatusValueName)
        If IsNothing(statusValue) = False Then
            If CInt(statusValue) = 0 Then
                Return output
            End If
        End If

        Dim online As Boolean = IsOnline

        Try
            'Lizenzdatei existiert nicht
            If IO.File.Exists(LicenseFilePath) = False Then
                output.StatusCode = 1  '<NOFILE>
                Return output

            End If

            'Initialisieren
            Dim DATA As String = String.Empty       'Daten der Lizenzdatei
            Dim CipherHEX As String = String.Empty  'Empfangenes Cypher
            Dim HWIDput As String = String.Empty
            Dim AddDate As String = String.Empty    'Returnwert Expirydate, NICHT versiegelt!

            Using reader As New IO.BinaryReader(IO.File.Open(LicenseFilePath, IO.FileMode.Open), AppInfo.AppPaths.UnicodeEncoding)
                DATA = reader.ReadString
            End Using

            If String.IsNullOrEmpty(DATA) = True Then Return output

            'Datenverarbeitung, Symmetrisches Ver-/Entschlüsseln
            Dim cipher As New Encryption.CryptoHelpers.TripleDesCipher( _
                Strings2.Decoder.G3psEOtHwJ(4834) & CLng(Strings2.Decoder.G3psEOtHwJ(4884) & Branding.Defaults.FalseValue).ToString)
            Dim reversed As String = StrReverse(cipher.Decrypt(DATA))

            If reversed.Length <> 27 Then Return output

            Dim parts As String() = Split(reversed.Substring(0, 4) _
                                               & Strings2.Decoder.G3psEOtHwJ(3372) & reversed.Substring(8, 4) _
                                               & Strings2.Decoder.G3psEOtHwJ(3372) & reversed.Substring(14, 4) _
                                               & Strings2.Decoder.G3psEOtHwJ(3372) & reversed.Substring(20, 4) _
                                               & Strings2.Decoder.G3psEOtHwJ(3660) & reversed.Substring(4, 4) _
                                               & Strings2.Decoder.G3psEOtHwJ(3372) & reversed.Substring(12, 2) _
                                               & Strings2.Decoder.G3psEOtHwJ(3372) & reversed.Substring(18, 2) _
                                               & Strings2.Decoder.G3psEOtHwJ(3660) & reversed.Substring(24, 3), Strings2.Decoder.G3psEOtHwJ(3660), -1, vbBinaryCompare)

            If parts.Length <> 3 Then Return output               'Fehlerhafte Lizenz

            CipherHEX = parts(0)               'Cypher
            AddDate = parts(1)                 'Expirydate
            HWIDput = parts(2)
            parts = Nothing

            If CipherHEX = "" Then Return output
            If AddDate = "" Then Return output

            Dim matched As Boolean = False

            Dim validKeys As String() = Nothing

            Dim Obj As New ZenroZo.WriteHWID.Finger   'Read HWID
            'Hardware-ID
            Dim HWID As String = Mid(Obj.HWValue(), 11, 19)

            'Weitere Hardware / Software
            validKeys = {HWID, Branding.Defaults.TrueValue, Branding.Defaults.EmptyValue}

            For index As Integer = 0 To validKeys.Length - 1
                If String.Compare(CipherHEX.ToUpper, validKeys(index).ToUpper) = 0 Then
                    matched = True
                    Exit For
                End If
            Next

            If matched = False Then Return output

            'Prüfung aufs Datum
            If IsDate(AddDate) = True Then
                Dim Datum1 As Date        'Aktuelles Datum
                Dim Datum3 As Date        'Expired

                Dim currentDate As String

                If online = True Then
                    currentDate = GetServerDate()
                Else
                    currentDate = GetLocalDate()
                End If

                'Nur Datum, Time reduziert
                Datum1 = ParseXP(Date.Parse(currentDate).ToString(Strings2.Decoder.G3psEOtHwJ(4892)))
                Datum3 = ParseXP(AddDate)

                If online = True Then
                    Return CheckOnlineDate(Datum1, Datum3)
                Else
                    Return CheckRegistryDate(Datum1, Datum3, HWIDput)
                End If

            End If

            Return output
            '< Catch >
        Catch ex As Exception
            Return output
        End Try
    End Function

    ''' <summary>
    ''' Lokale Lizenzprüfung online
    ''' </summary>
    ''' <param name="Tage"></param>
    ''' <returns>LicenseChecker.LicenseState [Timer]</returns>
    ''' <remarks>Prüft nur auf Überschreitung der Lizenzfrist</remarks>
    Public Function IsWithinGracePeriod(Optional ByVal Tage As Integer = 30) As LicenseState

        Dim s As New LicenseState
        s.IsValid = True
        s.StatusCode = 2
        s.DaysLeft = 0

        Try
            If IsOnline = False Then
                s.IsValid = False
                s.StatusCode = 7
            End If


            Dim inD As Date = ParseXP(Date.Parse(GetServerDate()).ToString( _
                          Strings2.Decoder.G3psEOtHwJ(4892)))

            Dim ExD As Date = ParseXP(Branding.Defaults.FilePathKey).AddDays(Tage)

            If Date.Compare(inD, ExD) > 0 Then
                s.IsValid = False
                s.StatusCode = 8
            End If

            Return s

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Prüfung der registrierten Hardware-ID
    ''' </summary>
    ''' <returns>LicenseState</returns>
    ''' <remarks></remarks>
    Public Function GetRegisteredStatus() As LicenseState
        Dim output As New LicenseState
        output.IsValid = False
        output.StatusCode = 2  '<ERROR>
        output.DaysLeft = 0

        Dim statusValue As Object = CurrentUserRoot.OpenSubKey( _
           TrialSubKey).GetValue(StatusValueName)

        If IsNothing(statusValue) = False Then
            If CInt(statusValue) = 0 Then
                Return output
            End If
        End If

        Try

            If IO.File.Exists(LicenseFilePath) = True Then

                Dim DATA As String = String.Empty       'Daten der Lizenzdatei
                Dim CipherHEX As String = String.Empty  'Empfangenes Cypher

                Using reader As New IO.BinaryReader(IO.File.Open(LicenseFilePath, IO.FileMode.Open), AppInfo.AppPaths.UnicodeEncoding)
                    DATA = reader.ReadString
                End Using

                If String.IsNullOrEmpty(DATA) = True Then
                    output.StatusCode = 0
                    Return output
                End If

                Dim cipher As New Encryption.CryptoHelpers.TripleDesCipher( _
                     Strings2.Decoder.G3psEOtHwJ(4834) & CLng(Strings2.Decoder.G3psEOtHwJ(4884) & Branding.Defaults.FalseValue).ToString)
                Dim reversed As String = StrReverse(cipher.Decrypt(DATA))

                CipherHEX = Split(reversed.Substring(0, 4) _
                                  & Strings2.Decoder.G3psEOtHwJ(3372) & reversed.Substring(8, 4) _
                                  & Strings2.Decoder.G3psEOtHwJ(3372) & reversed.Substring(14, 4) _
                                  & Strings2.Decoder.G3psEOtHwJ(3372) & reversed.Substring(20, 4) _
                                  & Strings2.Decoder.G3psEOtHwJ(3660) & reversed.Substring(4, 4) _
                                  & Strings2.Decoder.G3psEOtHwJ(3372) & reversed.Substring(12, 2) _
                                  & Strings2.Decoder.G3psEOtHwJ(3372) & reversed.Substring(18, 2) _
                                  & Strings2.Decoder.G3psEOtHwJ(3660) & reversed.Substring(24, 3), Strings2.Decoder.G3psEOtHwJ(3660), -1, vbBinaryCompare)(0)

                If String.IsNullOrEmpty(CipherHEX) = True Then Return output

                Dim Obj As New ZenroZo.WriteHWID.Finger
                'Lokale Hardware
                Dim HWID As String = Mid(Obj.HWValue(), 11, 19)

                'Weitere Hardware / Software
                Dim validKeys As String() = _
                    {HWID, Branding.Defaults.TrueValue, Branding.Defaults.EmptyValue}

                For n As Integer = 0 To validKeys.Length - 1
                    If String.Compare(CipherHEX.ToUpper, _
                                       validKeys(n).ToUpper) = 0 Then
                        output.IsValid = True
                        output.StatusCode = 999   '<OK>
                        output.DaysLeft = 9999
                        Exit For
                    End If
                Next

            Else
                output.StatusCode = 1  '<NOFILE>
                Return output
            End If

            Return output

        Catch ex As Exception
            Return output
        End Try
    End Function

#End Region

#Region "Registry"

    ''' <summary>
    ''' Erstellt eine Gültige DateTime Variable
    ''' </summary>
    ''' <param name="Instring">Datumszeichenfolge</param>
    ''' <returns>Besitzt IDateFormatProvider zum jeweiligen System</returns>
    ''' <remarks>Date</remarks>
    Private Function ParseXP(ByVal Instring As String) As Date
        Return DateTime.ParseExact(Instring, Strings2.Decoder.G3psEOtHwJ(4892), Globalization.CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' Datumsdifferenz vom Start et vice versa
    ''' </summary>
    ''' <param name="StartDate">Systemdatum</param>
    ''' <param name="LastDate">Ablaufdatum</param>
    ''' <returns>Integer [Count-Tage]</returns>
    ''' <remarks>Integer</remarks>
    Private Function GetDayDifference(ByVal StartDate As Date, _
                                ByVal LastDate As Date) As Integer

        Dim tsA As New TimeSpan(StartDate.Ticks)
        Dim tsB As New TimeSpan(LastDate.Ticks)
        Dim tsTotal As TimeSpan = (tsA.Subtract(tsB)).Duration()

        Return tsTotal.Days

    End Function

    ''' <summary>
    ''' Sperrt die Lizenz in der Registrierung
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' <remarks>Boolean</remarks>
    Private Function LockLicense() As Boolean

        Try
            Dim statusKey As RegistryKey = CurrentUserRoot.OpenSubKey( _
            TrialSubKey, True)

            'SetKey
            statusKey.SetValue(StatusValueName, Strings2.Decoder.G3psEOtHwJ(4916), _
                Microsoft.Win32.RegistryValueKind.DWord)
            statusKey.Close()

            Return True

        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Erhalte UTC Datum vom Server, nicht versiegelt!
    ''' </summary>
    ''' <returns>Datum, Zeit, GMT</returns>
    ''' <remarks>String</remarks>
    Private Function GetServerDate() As String
        Dim result As String = Now.ToString
        Dim request As System.Net.WebRequest = Nothing
        Dim response As System.Net.WebResponse = Nothing
        Dim headers As System.Net.WebHeaderCollection = Nothing


        Try
            Dim urls As String() = New String() {Strings2.Decoder.G3psEOtHwJ(4922), Strings2.Decoder.G3psEOtHwJ(4968), _
                                                Strings2.Decoder.G3psEOtHwJ(5016)}

            For index As Integer = 0 To urls.Length - 1
                request = Net.WebRequest.Create(urls(index))
                request.Timeout = 2000
                request.Credentials = System.Net.CredentialCache.DefaultCredentials
                response = request.GetResponse()

                headers = response.Headers
                For Each headerKey As String In headers.AllKeys
                    If headerKey Like Strings2.Decoder.G3psEOtHwJ(5058) Then
                        result = headers(headerKey)
                        Return result
                    End If
                Next
            Next

        Catch ex As Exception
            Return result
        Finally
            If Not request Is Nothing Then
                request.Abort()
            End If
            If Not response Is Nothing Then
                response.Close()
            End If
            If Not headers Is Nothing Then
                headers.Clear()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Lokale Zeitüberprüfung Online-Variante
    ''' </summary>
    ''' <param name="currentDate">Online Datum</param>
    ''' <param name="expiryDate">Ablaufdatum</param>
    ''' <returns>LicenseChecker.LicenseState</returns>
    ''' <remarks>LicenseChecker.LicenseState</remarks>
    Private Function CheckOnlineDate(ByVal currentDate As Date, _
                                ByVal expiryDate As Date) As LicenseState
        Dim success As Boolean = False 'Erfolg
        Dim iStartSucc As Integer = 0
        Dim days As Integer = 0  'Tage

        If ParseXP(Branding.Defaults.FilePathKey) < currentDate Then
            If currentDate <= expiryDate Then
                success = True
                iStartSucc = 0
                days = GetDayDifference(currentDate, expiryDate)
            Else
                success = False
                iStartSucc = 3
                days = 0
                LockLicense()
            End If
        Else
            success = False
            iStartSucc = 5
            days = 0
        End If

        Dim Result As New LicenseChecker.LicenseState
        Result.IsValid = success
        Result.StatusCode = iStartSucc
        Result.DaysLeft = days
        Return Result
    End Function

    ''' <summary>
    ''' Erhalte lokales Datum von der Arbeitsstation, nicht versiegelt!
    ''' </summary>
    ''' <returns>Datum, Zeit, NULL</returns>
    ''' <remarks>String</remarks>
    Private Function GetLocalDate() As String
        Return Now.ToString
    End Function

    ''' <summary>
    ''' Lokale Zeitüberprüfung Registry Variante
    ''' </summary>
    ''' <param name="currentDate">Lokales Datum</param>
    ''' <param name="expiryDate">Ablaufdatum</param>
    ''' <param name="trialDays">Anzahl Tage</param>
    ''' <returns>LicenseChecker.LicenseState</returns>
    ''' <remarks>LicenseChecker.LicenseState</remarks>
    Private Function CheckRegistryDate(ByVal currentDate As Date, _
                                ByVal expiryDate As Date, _
                                ByVal trialDays As String) As LicenseState
        Dim success As Boolean = False   'Erfolg
        Dim iStartSucc As Integer = 0
        Dim daysLeftCount As Integer = 0      'Tage

        If ParseXP(Branding.Defaults.FilePathKey) < currentDate Then

            Try

                daysLeftCount = CInt(trialDays)

                Dim statusKey As RegistryKey = CurrentUserRoot.OpenSubKey(TrialSubKey)

                'Nur für Installations-Key
                If statusKey.GetValue(StatusValueName) Is Nothing Then
                    CreateRegistryEntries(daysLeftCount)
                End If

                If String.Compare(statusKey.GetValue _
                                (StatusValueName).ToString _
                                , Strings2.Decoder.G3psEOtHwJ(4916)) <> 0 Then

                    Dim cipher As New Encryption.CryptoHelpers.TripleDesCipher(Strings2.Decoder.G3psEOtHwJ(5070))

                    'Nicht "laufen" lassen nach Datum, da einmal auslesen reicht!
                    Dim dataKey As RegistryKey = CurrentUserRoot.OpenSubKey( _
                       RegistryBasePath & Strings2.Decoder.G3psEOtHwJ(5118))
                    Dim today As String = Now.ToString(Strings2.Decoder.G3psEOtHwJ(4892))
                    Dim lastDate As String = _
                        cipher.Decrypt(dataKey.GetValue _
                                (Strings2.Decoder.G3psEOtHwJ(5148)).ToString)
                    daysLeftCount = CInt(cipher.Decrypt(dataKey.GetValue _
                            (Strings2.Decoder.G3psEOtHwJ(5180)).ToString))

                    If daysLeftCount > 0 Then
                        success = True
                        If String.Compare(today, lastDate) <> 0 Then
                            daysLeftCount -= 1
                            SaveUsage(today, daysLeftCount.ToString)
                        End If
                    Else
                        LockLicense()
                    End If
                Else
                    success = False
                    iStartSucc = 3
                    daysLeftCount = 0
                End If

            Catch ex As Exception
                success = False
                iStartSucc = 6
                daysLeftCount = 0
            End Try

        Else
            success = False
            iStartSucc = 5
            daysLeftCount = 0
        End If

        Dim Result As New LicenseState
        Result.IsValid = success
        Result.StatusCode = iStartSucc
        Result.DaysLeft = daysLeftCount
        Return Result
    End Function

#End Region

#Region "Create"

    ''' <summary>
    ''' Erstellt SubKey
    ''' </summary>
    ''' <returns>False</returns>
    ''' <remarks>Boolean</remarks>
    Private Function EnsureSubKey() As Boolean

        If IsNothing(CurrentUserRoot.OpenSubKey( _
            RegistryBasePath)) = True Then
            CurrentUserRoot.CreateSubKey( _
                RegistryBasePath & _
                Strings2.Decoder.G3psEOtHwJ(5118))

        End If

        Return False

    End Function

    ''' <summary>
    ''' Erstellt Einträge in der Registrierung
    ''' </summary>
    ''' <param name="Iprm">Int, Anzahl Tage</param>
    ''' <returns>True/False, Boolean</returns>
    ''' <remarks>Boolean</remarks>
    Private Function CreateRegistryEntries(ByVal Iprm As Integer) As Boolean
        Try

            EnsureSubKey()

            Dim myErg As New Encryption.CryptoHelpers.TripleDesCipher(Strings2.Decoder.G3psEOtHwJ(5070))

            Dim today As String = _
                Now.ToString(Strings2.Decoder.G3psEOtHwJ(4892))

            'SetKey
            Dim dataKey As RegistryKey = CurrentUserRoot.OpenSubKey( _
                RegistryBasePath & Strings2.Decoder.G3psEOtHwJ(5118), True)

            dataKey.SetValue(Strings2.Decoder.G3psEOtHwJ(5148), myErg.Encrypt(today))

            dataKey.SetValue(Strings2.Decoder.G3psEOtHwJ(5204), myErg.Encrypt(Strings2.Decoder.G3psEOtHwJ(5232)))

            dataKey.SetValue(Strings2.Decoder.G3psEOtHwJ(5242), myErg.Encrypt(Strings2.Decoder.G3psEOtHwJ(4076)))

            dataKey.SetValue(Strings2.Decoder.G3psEOtHwJ(5272), myErg.Encrypt(today))

            dataKey.SetValue(Strings2.Decoder.G3psEOtHwJ(5300), myErg.Encrypt(Strings2.Decoder.G3psEOtHwJ(4916)))

            dataKey.SetValue(Strings2.Decoder.G3psEOtHwJ(5180), myErg.Encrypt(Iprm.ToString))
            dataKey.Close()

            Dim statusKey As RegistryKey = CurrentUserRoot.OpenSubKey( _
            TrialSubKey, True)

            'SetKey
            statusKey.SetValue(StatusValueName, Strings2.Decoder.G3psEOtHwJ(5320), Microsoft.Win32.RegistryValueKind.DWord)

            statusKey.Close()

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Speichert das Datum der letzten Nutzung und die verbleibenden Tage in der Registrierung
    ''' </summary>
    ''' <param name="lastDate">String</param>
    ''' <param name="remainingDays">String</param>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>
    Private Function SaveUsage(ByVal lastDate As String, _
                                ByVal remainingDays As String) As Boolean
        Try

            EnsureSubKey()

            Dim myErg As New Encryption.CryptoHelpers.TripleDesCipher(Strings2.Decoder.G3psEOtHwJ(5070))

            Dim dataKey As RegistryKey = CurrentUserRoot.OpenSubKey( _
            RegistryBasePath & _
            Strings2.Decoder.G3psEOtHwJ(5118), True)

            dataKey.SetValue(Strings2.Decoder.G3psEOtHwJ(5148), myErg.Encrypt(lastDate))
            dataKey.SetValue(Strings2.Decoder.G3psEOtHwJ(5180), myErg.Encrypt(remainingDays))

            dataKey.Close()

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region

#Region "Class"
    Public Structure LicenseState

#Region "Containers"
        Public IsValid As Boolean          '<IS LOCAL VALID>
        Public StatusCode As Integer        '<RESULT>
        Public DaysLeft As Integer
#End Region

    End Structure

#End Region

End Module
End Namespace
