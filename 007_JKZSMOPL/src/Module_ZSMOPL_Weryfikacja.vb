' Sets up a shared SOAP client for the message-status service, then uses it to fetch the status of
' a sent message and store that status, with its error notes, in table JK_ZSMOPL.
' Ustaw_Polaczenie_Weryfikacja_Komunikatu builds a custom binding that signs messages with a
' certificate and assigns the module-wide _StatusKomunikatuDMZClient. Weryfikacja_Komunikatu reads
' that field without checking it, so the setup method must run first. Both methods catch every
' exception and report it through JK_Komunikat instead of rethrowing it.
Imports JK_ZSMOPL.ZSMOPLService_StatusKomunikatu
Imports JK_Bibliotekax_4

Module Module_ZSMOPL_Weryfikacja
    ''' <summary>
    ''' Shared by both methods. If setup fails before the assignment, it stays Nothing or keeps the
    ''' earlier client.
    ''' </summary>
    Public _StatusKomunikatuDMZClient As StatusKomunikatuDMZClient

    'Ustawiam połączenie ogólne
    Public Sub Ustaw_Polaczenie_Weryfikacja_Komunikatu()
        Try
            'Technika dostępu relacyjnego
            Dim _SecurityBindingElement As ServiceModel.Channels.SecurityBindingElement
            ' Message-level security in which both sides are identified by X.509 certificates,
            ' using the WS-Security 1.0 profile given here.
            _SecurityBindingElement = ServiceModel.Channels.SecurityBindingElement.CreateMutualCertificateBindingElement(ServiceModel.MessageSecurityVersion.WSSecurity10WSTrustFebruary2005WSSecureConversationFebruary2005WSSecurityPolicy11BasicSecurityProfile10)
            _SecurityBindingElement.MessageSecurityVersion = ServiceModel.MessageSecurityVersion.WSSecurity10WSTrustFebruary2005WSSecureConversationFebruary2005WSSecurityPolicy11BasicSecurityProfile10
            ' No timestamp is put in the security header, and replies that have no security header
            ' are still accepted.
            _SecurityBindingElement.IncludeTimestamp = False
            _SecurityBindingElement.EnableUnsecuredResponse = True
            'Codowanie komunikatu
            Dim _TextMessageEncoding As ServiceModel.Channels.TextMessageEncodingBindingElement = New ServiceModel.Channels.TextMessageEncodingBindingElement()
            ' Requests use SOAP 1.1 envelopes, and the text encoder is then wrapped by
            ' CustomMessageEncoderBindingElement.
            _TextMessageEncoding.MessageVersion = ServiceModel.Channels.[MessageVersion].Soap11
            Dim _MessageEncoding As New CustomMessageEncoderBindingElement(_TextMessageEncoding)
            'Transport
            Dim _HTTPTransport As New ServiceModel.Channels.HttpsTransportBindingElement
            ' TLS runs without a client certificate, because the certificate is applied at message
            ' level instead.
            _HTTPTransport.RequireClientCertificate = False
            'Właściwy Binding
            Dim _CustomBinding As New ServiceModel.Channels.CustomBinding()
            ' Order matters: WCF expects security first, then the encoder, with the transport last
            ' in the stack.
            _CustomBinding.Elements.Add(_SecurityBindingElement)
            _CustomBinding.Elements.Add(_MessageEncoding)
            _CustomBinding.Elements.Add(_HTTPTransport)

            'Certyfikat
            Dim cert = New System.Security.Cryptography.X509Certificates.X509Certificate2(Plik_certyfikatu, Haslo_do_certyfikatu)
            ' The certificate's simple name becomes the DNS identity the endpoint expects. It
            ' matches the same certificate, which is set below as the default service certificate.
            Dim spn As String = cert.GetNameInfo(Security.Cryptography.X509Certificates.X509NameType.SimpleName, False)
            ' The address comes from the setting read by Rejestr_Odczytaj, and the empty header
            ' array adds no address headers. An address that is not a valid URI makes the Uri
            ' constructor throw.
            Dim ea = New ServiceModel.EndpointAddress(New Uri(Rejestr_Odczytaj("Adres usługi statusu komunikatu", False)), ServiceModel.EndpointIdentity.CreateDnsIdentity(spn), New ServiceModel.Channels.AddressHeader(-1) {})

            ' Ustawiam poprawnie klienta na podstawie ustawień
            _StatusKomunikatuDMZClient = New StatusKomunikatuDMZClient(_CustomBinding, ea)
            ' Sign only: message bodies are signed but not encrypted.
            _StatusKomunikatuDMZClient.Endpoint.Contract.ProtectionLevel = Net.Security.ProtectionLevel.Sign
            _StatusKomunikatuDMZClient.ChannelFactory.Credentials.ClientCertificate.Certificate = cert
            ' The same certificate serves both as the client credential and as the default
            ' certificate for the service side.
            _StatusKomunikatuDMZClient.ChannelFactory.Credentials.ServiceCertificate.DefaultCertificate = cert

        Catch ex As Exception
            ' A failure shows the exception text after the "Błąd:|" prefix and leaves the method
            ' without rethrowing.
            JK_Komunikat(Form_Komunikat_Module._Tlo.Normalne, Form_Komunikat_Module._Ikona.Blad, "", "Błąd:|" & ex.Message, "", Form_Komunikat_Module._Button_Ikona.Brak, "", Form_Komunikat_Module._Button_Ikona.OK, True, -1, DialogResult.OK)
        End Try

    End Sub

    'Sprawdzam status komunikatu
    Public Sub Weryfikacja_Komunikatu(_IdentyfikatorKomunikatuMT_ID As String)
        Try
            Dim Status_komunikatu As String
            ' Tworzymy parametr żądania
            Dim _Parametr As New KomunikatDMZ
            ' CLng throws for an identifier that is not numeric, so no request is sent and the
            ' error dialog appears instead.
            _Parametr.identyfikatorKomunikatu = CLng(_IdentyfikatorKomunikatuMT_ID)
            ' Repaints TS_Lewy before and after the blocking service call so the window shows its
            ' current state.
            Form1.TS_Lewy.Refresh()
            ' This is a synchronous call. It throws if setup has not assigned the client, and that
            ' error lands in the catch block.
            Dim result As Status = _StatusKomunikatuDMZClient.zapytajOStatusKomunikatu(_Parametr)
            Form1.TS_Lewy.Refresh()
            ' Obsługujemy odpowiedź

            Status_komunikatu = result.statusKomunikatu

            ' Collects top-level errors first, then the errors of each transaction, each as two
            ' lines followed by a blank line. For one error E1 with text Brak and value X the
            ' result is "E1: Brak", CRLF, "Błędna wartość: X", and Trim drops the trailing line
            ' breaks.
            Dim Uwagi As String = ""
            ' Either list may be Nothing when the response carries no errors, hence the check
            ' before each loop.
            If Not IsNothing(result.blad) Then
                For Each e As Blad In result.blad
                    Uwagi = Uwagi & e.kodBledu & ": " & e.opisBledu & vbCrLf & "Błędna wartość: " & e.wartoscBledna & vbCrLf & vbCrLf
                Next
            End If
            If Not IsNothing(result.transakcja) Then
                For Each _Transakcja As Transakcja In result.transakcja
                    If Not IsNothing(_Transakcja.blad) Then
                        For Each e As Blad In _Transakcja.blad
                            Uwagi = Uwagi & e.kodBledu & ": " & e.opisBledu & vbCrLf & "Błędna wartość: " & e.wartoscBledna & vbCrLf & vbCrLf
                        Next
                    End If
                Next
            End If

            Form1.TS_Lewy.Refresh()
            ' Apostrophes are doubled so that quotes in the status, the notes or the identifier
            ' stay inside the SQL literals. The row is matched by the identifier text, not by the
            ' number sent to the service.
            Tabela_WykonajPolecenie("update JK_ZSMOPL set JK_ZSMOPL_Status ='" & Replace(Status_komunikatu, "'", "''") & "', JK_ZSMOPL_Uwagi = '" & Replace(Uwagi.Trim, "'", "''") & "' where JK_ZSMOPL_IDWysylki = '" & Replace(_IdentyfikatorKomunikatuMT_ID, "'", "''") & "'", False, 0)

        Catch ex As Exception
            JK_Komunikat(Form_Komunikat_Module._Tlo.Normalne, Form_Komunikat_Module._Ikona.Blad, "", "Błąd:|" & ex.Message, "", Form_Komunikat_Module._Button_Ikona.Brak, "", Form_Komunikat_Module._Button_Ikona.OK, True, -1, DialogResult.OK)
        End Try

    End Sub


End Module
