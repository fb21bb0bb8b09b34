<Serializable()> _
Public Class CAnomaliesManagement

    <Serializable()> _
    Public Structure T_Anomalie
        ''' <summary>Fonte dell'errore:
        ''' <seealso cref="CAnomaliesManagement.e_Source"/></summary>
        Public source As e_Source
        ''' <summary>Livello dell'errore: 
        ''' <seealso cref="CAnomaliesManagement.e_Livello"/></summary>
        Public level As e_Livello
        ''' <summary>Specifica numerica dell'errore:
        ''' <seealso cref="CAnomaliesManagement.e_Codice"/></summary>
        Public code As e_Codice
    End Structure

    ''' <summary>Elenco delle anomalie possibili:
    ''' da {Sistema, dispositivo, installazione}.e_codice[x]</summary>
    <Serializable()> _
    Public Enum e_Codice As Long
        ''' <summary>
        ''' Members are stored and serialized by number. Each hex literal equals the decimal value
        ''' beside it, and GetFullCode prints that decimal form, so renumbering a member changes
        ''' every code it emits.
        ''' </summary>
        Lettura_non_disponibile = &H186A1 '100001
        Lettura_nulla = &H186A2 '100002
        Data_invalida = &H186A3 '100003
        Lettura_non_coerente_o_nel_futuro = &H186A4 '100004
        Portata_radio_insufficiente = &H186A5 '100005
        Password_persa = &H186A6 '100006
        Dati_di_configurazione_rete_persi = &H186A7 '100007
        Dati_di_progetto_persi = &H186A8 '100008
        Display_non_funzionante = &H30D41 '200001
        Ripartitore_con_sigillo_mancante = &H30D42 '200002
        Ripartitore_con_contenitore_visivamente_danneggiato = &H30D43 '200003
        Ripartitore_fissato_in_una_posizione_errata = &H30D44 '200004
        Radiatore_diverso_da_quello_identificato = &H30D45 '200005
        Montaggio_errato_della_placca = &H30D46 '200006
        Montaggio_errato_del_cover_frontale = &H30D47 '200007
    End Enum

    ''' <summary>la severità dell'anomalia
    ''' da {Sistema, dispositivo, installazione}.e_codice[x]</summary>
    <Serializable()> _
    Public Enum e_Livello As Long
        Sistema = 10
        dispositivo = 20
        installazione = 30
    End Enum

    ''' <summary>la fonte dell'anomalia
    ''' da e_codice.Lettura_non_disponibile.[Segnalato_Utente_immobile,Segnalato_Operatore,
    ''' Lettura_Remota,Lettura_Locale_da_Concentratore,Lettura_da_WBF,Lettura_Completa]</summary>
    <Serializable()> _
    Public Enum e_Source As Long
        Lettura_Remota = 10 ''' la lettura è remota
        Lettura_Locale_da_Concentratore = 20  ''' la lettura è estratta da GW e occorre passare dalla connessione locale con cavo
        Lettura_WBF = 30  ''' la lettura è estratta da archivio WBF
        Lettura_Completa = 40  ''' la lettura è Locale completa (con modalita' tecnica)
        Segnalato_Utente_immobile = 80  ''' l'utente lo ha comunicato verbalmente
        Segnalato_Operatore = 90  ''' lo ha comunicato l'operatore
    End Enum

    Public Anomalia As T_Anomalie

    Public Sub New()
        Anomalia.source = 0
        Anomalia.level = 0
        Anomalia.code = 0
    End Sub

    ''' <summary>
    ''' Builds "source.level.code" from the numbers, e.g. source 10, level 20 and code 100001 give
    ''' "10.20.100001". Source and level print their number even when undefined. Only an undefined
    ''' code is shown as "H" plus at least four hex digits, so a new instance gives "0.0.H0000".
    ''' </summary>
    Public Shared Function GetFullCode(ByVal Anomalia As T_Anomalie) As String
        Dim sTxt As String = ""
        sTxt = CStr(Anomalia.source)
        sTxt = sTxt + "."
        sTxt = sTxt + CStr(Anomalia.level)
        sTxt = sTxt + "."
        If System.Enum.IsDefined(GetType(e_Codice), Anomalia.code) = True Then
            sTxt = sTxt + CStr(Anomalia.code)
        Else
            sTxt = sTxt + "H" + CLng(Anomalia.code).ToString("X4")
        End If
        Return sTxt
    End Function

    ''' <summary>
    ''' Uses the same layout as GetFullCode but with member names, underscores turned to spaces.
    ''' Renaming a member changes this text.
    ''' </summary>
    Public Shared Function GetGescription(ByVal Anomalia As T_Anomalie) As String
        Dim sTxt As String = ""
        sTxt = Anomalia.source.ToString.Replace("_", " ")
        sTxt = sTxt + "."
        sTxt = sTxt + Anomalia.level.ToString.Replace("_", " ")
        sTxt = sTxt + "."
        If System.Enum.IsDefined(GetType(e_Codice), Anomalia.code) = True Then
            sTxt = sTxt + Anomalia.code.ToString.Replace("_", " ")
        Else
            sTxt = sTxt + "H" + CLng(Anomalia.code).ToString("X4")
        End If
        Return sTxt
    End Function

End Class
