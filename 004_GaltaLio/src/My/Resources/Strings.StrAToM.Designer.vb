Namespace My.Resources

    Partial Friend Class Strings

        Friend Shared ReadOnly Property Str_Art_Net_alle_Universes() As String
            Get
                Return ResourceManager.GetString("Str_Art_Net_alle_Universes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_auf_und_ab() As String
            Get
                Return ResourceManager.GetString("Str_auf_und_ab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_aus_Datei_lesen_und_Update() As String
            Get
                Return ResourceManager.GetString("Str_aus_Datei_lesen_und_Update", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_ausgewaehlte_Geraete() As String
            Get
                Return ResourceManager.GetString("Str_ausgewaehlte_Geraete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Beenden() As String
            Get
                Return ResourceManager.GetString("Str_Beenden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Beenden_Frage() As String
            Get
                Return ResourceManager.GetString("Str_Beenden_Frage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Beenden_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Beenden_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Bereich() As String
            Get
                Return ResourceManager.GetString("Str_Bereich", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_bis() As String
            Get
                Return ResourceManager.GetString("Str_bis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Bitte_GaltaLio_ausschalten_Danke() As String
            Get
                Return ResourceManager.GetString("Str_Bitte_GaltaLio_ausschalten_Danke", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Bitte_eingeben() As String
            Get
                Return ResourceManager.GetString("Str_Bitte_eingeben", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Bitte_ueberpruefen_Sie_die_folgenden_Parameter() As String
            Get
                Return ResourceManager.GetString("Str_Bitte_ueberpruefen_Sie_die_folgenden_Parameter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Buegel() As String
            Get
                Return ResourceManager.GetString("Str_Buegel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Buegel_Torrotation() As String
            Get
                Return ResourceManager.GetString("Str_Buegel_Torrotation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Build() As String
            Get
                Return ResourceManager.GetString("Str_Build", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Copy_selected_Port_to() As String
            Get
                Return ResourceManager.GetString("Str_Copy_selected_Port_to", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Copyright() As String
            Get
                Return ResourceManager.GetString("Str_Copyright", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Darf_GaltaLio_Ihre_IP_Einstellungen_veraendern() As String
            Get
                Return ResourceManager.GetString("Str_Darf_GaltaLio_Ihre_IP_Einstellungen_veraendern", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Datei() As String
            Get
                Return ResourceManager.GetString("Str_Datei", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Datei_enthaelt_kein_passendes_Protokoll() As String
            Get
                Return ResourceManager.GetString("Str_Datei_enthaelt_kein_passendes_Protokoll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Datei_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Datei_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Datei1() As String
            Get
                Return ResourceManager.GetString("Str_Datei1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Dateifehler() As String
            Get
                Return ResourceManager.GetString("Str_Dateifehler", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Dateifehler_keine_Geraeteliste() As String
            Get
                Return ResourceManager.GetString("Str_Dateifehler_keine_Geraeteliste", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Daten_empfangen_Komma_() As String
            Get
                Return ResourceManager.GetString("Str_Daten_empfangen_Komma_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Daten_nicht_gesichert_Beenden_Fragezeichen() As String
            Get
                Return ResourceManager.GetString("Str_Daten_nicht_gesichert_Beenden_Fragezeichen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Debugging_DALDAREL_Konfigurationstool() As String
            Get
                Return ResourceManager.GetString("Str_Debugging_DALDAREL_Konfigurationstool", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Defaultwerte_laden() As String
            Get
                Return ResourceManager.GetString("Str_Defaultwerte_laden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_des_Geraetes_ueberschreiben_Fragezeichen() As String
            Get
                Return ResourceManager.GetString("Str_des_Geraetes_ueberschreiben_Fragezeichen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_DHCP() As String
            Get
                Return ResourceManager.GetString("Str_DHCP", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Die_Datenbank_fuer_die_Switch_Gruppen_ist_inkonsistent() As String
            Get
                Return ResourceManager.GetString("Str_Die_Datenbank_fuer_die_Switch_Gruppen_ist_inkonsistent", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Die_doppelten_IP_Adressen_werden_geloescht_um_Gruppendatenbank_wiederherzustellen() As String
            Get
                Return ResourceManager.GetString("Str_Die_doppelten_IP_Adressen_werden_geloescht_um_Gruppendatenbank_wiederherzustellen" &
                        "", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Diese_Aenderungen_werden_am_Programmende_wieder_rueckgaengig_gemacht() As String
            Get
                Return ResourceManager.GetString("Str_Diese_Aenderungen_werden_am_Programmende_wieder_rueckgaengig_gemacht", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Diesen_Netzwerkadapter_fuer_GaltaLio_aktivieren() As String
            Get
                Return ResourceManager.GetString("Str_Diesen_Netzwerkadapter_fuer_GaltaLio_aktivieren", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Diesen_Netzwerkadapter_fuer_GaltaLio_deaktivieren() As String
            Get
                Return ResourceManager.GetString("Str_Diesen_Netzwerkadapter_fuer_GaltaLio_deaktivieren", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Dimmer() As String
            Get
                Return ResourceManager.GetString("Str_Dimmer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Dimmerparameter_props() As String
            Get
                Return ResourceManager.GetString("Str_Dimmerparameter_props", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_DMX_Puffer() As String
            Get
                Return ResourceManager.GetString("Str_DMX_Puffer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_DMX_Startadresse() As String
            Get
                Return ResourceManager.GetString("Str_DMX_Startadresse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_DMX_Steuerkanal() As String
            Get
                Return ResourceManager.GetString("Str_DMX_Steuerkanal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_DMX_Tab() As String
            Get
                Return ResourceManager.GetString("Str_DMX_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_DMX_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_DMX_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_druecken() As String
            Get
                Return ResourceManager.GetString("Str_druecken", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Dynamisch() As String
            Get
                Return ResourceManager.GetString("Str_Dynamisch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_einlesen() As String
            Get
                Return ResourceManager.GetString("Str_einlesen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Einstellungen() As String
            Get
                Return ResourceManager.GetString("Str_Einstellungen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Einstellungen_speichern() As String
            Get
                Return ResourceManager.GetString("Str_Einstellungen_speichern", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Einstellungen_Tab() As String
            Get
                Return ResourceManager.GetString("Str_Einstellungen_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Einstellungen_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_Einstellungen_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_empfaengt_() As String
            Get
                Return ResourceManager.GetString("Str_empfaengt_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_empfange_Pakete() As String
            Get
                Return ResourceManager.GetString("Str_empfange_Pakete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Empfangen_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Empfangen_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Erlaubte_Werte() As String
            Get
                Return ResourceManager.GetString("Str_Erlaubte_Werte", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Erweiterte_DALDAREL_Device_Features() As String
            Get
                Return ResourceManager.GetString("Str_Erweiterte_DALDAREL_Device_Features", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Es_sind_nur_kleine_Zeichen_und_Leerzeichen_erlaubt() As String
            Get
                Return ResourceManager.GetString("Str_Es_sind_nur_kleine_Zeichen_und_Leerzeichen_erlaubt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Extras_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Extras_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Falscher_Wert_eingegeben() As String
            Get
                Return ResourceManager.GetString("Str_Falscher_Wert_eingegeben", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Farbwechsler() As String
            Get
                Return ResourceManager.GetString("Str_Farbwechsler", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Fehler_bei_Erstellung_MasterSwitch_Datenbank() As String
            Get
                Return ResourceManager.GetString("Str_Fehler_bei_Erstellung_MasterSwitch_Datenbank", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Fehler_bei_Erstellung_MasterSwitch_Datenbank_Siehe_Debugtxt() As String
            Get
                Return ResourceManager.GetString("Str_Fehler_bei_Erstellung_MasterSwitch_Datenbank_Siehe_Debugtxt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Fehler_bei_Programminitialisierung() As String
            Get
                Return ResourceManager.GetString("Str_Fehler_bei_Programminitialisierung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Fehler_bei_Programminitialisierung_Siehe_Debugdatei() As String
            Get
                Return ResourceManager.GetString("Str_Fehler_bei_Programminitialisierung_Siehe_Debugdatei", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Fehler_beim_Senden_Fehlercode() As String
            Get
                Return ResourceManager.GetString("Str_Fehler_beim_Senden_Fehlercode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Fehler_beim_Senden_Siehe_Debugdatei() As String
            Get
                Return ResourceManager.GetString("Str_Fehler_beim_Senden_Siehe_Debugdatei", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Fehler_Bitte_erneut_versuchen() As String
            Get
                Return ResourceManager.GetString("Str_Fehler_Bitte_erneut_versuchen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Fehler_erkannt() As String
            Get
                Return ResourceManager.GetString("Str_Fehler_erkannt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Fehler_in_der_Parameterdatei() As String
            Get
                Return ResourceManager.GetString("Str_Fehler_in_der_Parameterdatei", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Fehler_kein_Geraet_ausgewaehlt() As String
            Get
                Return ResourceManager.GetString("Str_Fehler_kein_Geraet_ausgewaehlt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Fehlerhafter_Datenbankeintrag() As String
            Get
                Return ResourceManager.GetString("Str_Fehlerhafter_Datenbankeintrag", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Filter_an() As String
            Get
                Return ResourceManager.GetString("Str_Filter_an", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Filter_aus() As String
            Get
                Return ResourceManager.GetString("Str_Filter_aus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Filter_ignorieren() As String
            Get
                Return ResourceManager.GetString("Str_Filter_ignorieren", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Filter_invers() As String
            Get
                Return ResourceManager.GetString("Str_Filter_invers", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Firmware_Datei_enthaelt_keine_Revisionsinformationen() As String
            Get
                Return ResourceManager.GetString("Str_Firmware_Datei_enthaelt_keine_Revisionsinformationen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Firmware_fuer_die_ausgewaehlten_Geraete_aendern() As String
            Get
                Return ResourceManager.GetString("Str_Firmware_fuer_die_ausgewaehlten_Geraete_aendern", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Firmware_Update() As String
            Get
                Return ResourceManager.GetString("Str_Firmware_Update", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Firmware_Update_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Firmware_Update_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Firmware_Updates_fertig() As String
            Get
                Return ResourceManager.GetString("Str_Firmware_Updates_fertig", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Fixtures() As String
            Get
                Return ResourceManager.GetString("Str_Fixtures", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_from() As String
            Get
                Return ResourceManager.GetString("Str_from", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Frontpanel() As String
            Get
                Return ResourceManager.GetString("Str_Frontpanel", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_FW_Upload_Fehler_fuer() As String
            Get
                Return ResourceManager.GetString("Str_FW_Upload_Fehler_fuer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_gebunden_an() As String
            Get
                Return ResourceManager.GetString("Str_gebunden_an", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Generate_XML() As String
            Get
                Return ResourceManager.GetString("Str_Generate_XML", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Geraet() As String
            Get
                Return ResourceManager.GetString("Str_Geraet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Geraet_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Geraet_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Geraet_nicht_gefunden() As String
            Get
                Return ResourceManager.GetString("Str_Geraet_nicht_gefunden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Geraet_nicht_online() As String
            Get
                Return ResourceManager.GetString("Str_Geraet_nicht_online", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Geraet_wurde_zuletzt_lokal_bedient() As String
            Get
                Return ResourceManager.GetString("Str_Geraet_wurde_zuletzt_lokal_bedient", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Geraete() As String
            Get
                Return ResourceManager.GetString("Str_Geraete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Geraete_der_Gruppe() As String
            Get
                Return ResourceManager.GetString("Str_Geraete_der_Gruppe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Geraete_in_Datenaustausch() As String
            Get
                Return ResourceManager.GetString("Str_Geraete_in_Datenaustausch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Geraete_unterschiedlich_Abbruch() As String
            Get
                Return ResourceManager.GetString("Str_Geraete_unterschiedlich_Abbruch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Geraeteliste() As String
            Get
                Return ResourceManager.GetString("Str_Geraeteliste", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Geraeteliste_Einlesen_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Geraeteliste_Einlesen_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Geraeteliste_Speichern_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Geraeteliste_Speichern_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Global_DMX_settings() As String
            Get
                Return ResourceManager.GetString("Str_Global_DMX_settings", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Grund() As String
            Get
                Return ResourceManager.GetString("Str_Grund", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Gruppe() As String
            Get
                Return ResourceManager.GetString("Str_Gruppe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Gruppenauswahl() As String
            Get
                Return ResourceManager.GetString("Str_Gruppenauswahl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Gruppenname() As String
            Get
                Return ResourceManager.GetString("Str_Gruppenname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Gruppenname_angeben() As String
            Get
                Return ResourceManager.GetString("Str_Gruppenname_angeben", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Gruppenname_zu_lang() As String
            Get
                Return ResourceManager.GetString("Str_Gruppenname_zu_lang", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Hardware_not_compatible() As String
            Get
                Return ResourceManager.GetString("Str_Hardware_not_compatible", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Hardware_unterschiedlich() As String
            Get
                Return ResourceManager.GetString("Str_Hardware_unterschiedlich", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Hilfe_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Hilfe_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Hilfedatei_nicht_verfuegbar_Siehe_Debugtxt() As String
            Get
                Return ResourceManager.GetString("Str_Hilfedatei_nicht_verfuegbar_Siehe_Debugtxt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_hold() As String
            Get
                Return ResourceManager.GetString("Str_hold", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Identifizieren() As String
            Get
                Return ResourceManager.GetString("Str_Identifizieren", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Identifizieren_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Identifizieren_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Identische_IP_Adressen_fuer_mehrere_Geraete_gefunden() As String
            Get
                Return ResourceManager.GetString("Str_Identische_IP_Adressen_fuer_mehrere_Geraete_gefunden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Ignorieren() As String
            Get
                Return ResourceManager.GetString("Str_Ignorieren", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_illegal_characters_detected() As String
            Get
                Return ResourceManager.GetString("Str_illegal_characters_detected", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_in_Datei_schreiben() As String
            Get
                Return ResourceManager.GetString("Str_in_Datei_schreiben", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_inaktiv() As String
            Get
                Return ResourceManager.GetString("Str_inaktiv", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Informationen() As String
            Get
                Return ResourceManager.GetString("Str_Informationen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Informationen_Tab() As String
            Get
                Return ResourceManager.GetString("Str_Informationen_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Instanzen_der_UDP_Sockets() As String
            Get
                Return ResourceManager.GetString("Str_Instanzen_der_UDP_Sockets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_IP_auf_DHCP_setzen_Frage() As String
            Get
                Return ResourceManager.GetString("Str_IP_auf_DHCP_setzen_Frage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_IP_auf_Static_setzen_Frage() As String
            Get
                Return ResourceManager.GetString("Str_IP_auf_Static_setzen_Frage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_IP_Config_aus_Datei_abrufen() As String
            Get
                Return ResourceManager.GetString("Str_IP_Config_aus_Datei_abrufen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_IP_Config_speichern() As String
            Get
                Return ResourceManager.GetString("Str_IP_Config_speichern", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_IPv6_gefunden() As String
            Get
                Return ResourceManager.GetString("Str_IPv6_gefunden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Ja() As String
            Get
                Return ResourceManager.GetString("Str_Ja", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_kein_Empfang() As String
            Get
                Return ResourceManager.GetString("Str_kein_Empfang", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Kein_Geraet_ausgewaehlt() As String
            Get
                Return ResourceManager.GetString("Str_Kein_Geraet_ausgewaehlt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Kein_Name_vergeben() As String
            Get
                Return ResourceManager.GetString("Str_Kein_Name_vergeben", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Kein_Netzwerk_gefunden_Abbruch() As String
            Get
                Return ResourceManager.GetString("Str_Kein_Netzwerk_gefunden_Abbruch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_kein_Senden() As String
            Get
                Return ResourceManager.GetString("Str_kein_Senden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Kein_Universe() As String
            Get
                Return ResourceManager.GetString("Str_Kein_Universe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Keine_Geraete_ausgewaehlt() As String
            Get
                Return ResourceManager.GetString("Str_Keine_Geraete_ausgewaehlt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_keine_Gruppeninformationen_verfuegbar() As String
            Get
                Return ResourceManager.GetString("Str_keine_Gruppeninformationen_verfuegbar", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Keine_gueltige_Adresse() As String
            Get
                Return ResourceManager.GetString("Str_Keine_gueltige_Adresse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Keine_gueltige_IP_Adresse() As String
            Get
                Return ResourceManager.GetString("Str_Keine_gueltige_IP_Adresse", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Keine_gueltige_Parameterdatei() As String
            Get
                Return ResourceManager.GetString("Str_Keine_gueltige_Parameterdatei", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Keine_Last() As String
            Get
                Return ResourceManager.GetString("Str_Keine_Last", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_keine_MasterPort_Gruppeninformationen_verfuegbar() As String
            Get
                Return ResourceManager.GetString("Str_keine_MasterPort_Gruppeninformationen_verfuegbar", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_KlammerAnz() As String
            Get
                Return ResourceManager.GetString("Str_KlammerAnz", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Komma_ignorieren() As String
            Get
                Return ResourceManager.GetString("Str_Komma_ignorieren", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Komma_invers() As String
            Get
                Return ResourceManager.GetString("Str_Komma_invers", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Kommandozeilenparameter() As String
            Get
                Return ResourceManager.GetString("Str_Kommandozeilenparameter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Kommunikations_Timeout_fuer() As String
            Get
                Return ResourceManager.GetString("Str_Kommunikations_Timeout_fuer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Kurzschluss_gegen_Vcc() As String
            Get
                Return ResourceManager.GetString("Str_Kurzschluss_gegen_Vcc", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Kurzschluss_oder_Temperaturfehler() As String
            Get
                Return ResourceManager.GetString("Str_Kurzschluss_oder_Temperaturfehler", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Laenge() As String
            Get
                Return ResourceManager.GetString("Str_Laenge", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Langname_aktualisieren() As String
            Get
                Return ResourceManager.GetString("Str_Langname_aktualisieren", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Laola() As String
            Get
                Return ResourceManager.GetString("Str_Laola", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_LCon_Param_set() As String
            Get
                Return ResourceManager.GetString("Str_LCon_Param_set", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Licht_empfangen() As String
            Get
                Return ResourceManager.GetString("Str_Licht_empfangen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Licht_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Licht_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Licht_senden() As String
            Get
                Return ResourceManager.GetString("Str_Licht_senden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_licht_tab() As String
            Get
                Return ResourceManager.GetString("Str_licht_tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Licht_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_Licht_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_LichtConfig() As String
            Get
                Return ResourceManager.GetString("Str_LichtConfig", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_LichtConfiguration() As String
            Get
                Return ResourceManager.GetString("Str_LichtConfiguration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_LichtKonfiguration() As String
            Get
                Return ResourceManager.GetString("Str_LichtKonfiguration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Lichtsenden() As String
            Get
                Return ResourceManager.GetString("Str_Lichtsenden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_linear() As String
            Get
                Return ResourceManager.GetString("Str_linear", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Linien() As String
            Get
                Return ResourceManager.GetString("Str_Linien", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_links() As String
            Get
                Return ResourceManager.GetString("Str_links", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Loaded_from_File() As String
            Get
                Return ResourceManager.GetString("Str_Loaded_from_File", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_loeschen() As String
            Get
                Return ResourceManager.GetString("Str_loeschen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Loeschen_mit_Einzelaufforderung() As String
            Get
                Return ResourceManager.GetString("Str_Loeschen_mit_Einzelaufforderung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_loeschen1() As String
            Get
                Return ResourceManager.GetString("Str_loeschen1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_logarithmic() As String
            Get
                Return ResourceManager.GetString("Str_logarithmic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Logdatei() As String
            Get
                Return ResourceManager.GetString("Str_Logdatei", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_lokal() As String
            Get
                Return ResourceManager.GetString("Str_lokal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_DALDARELTool_chm() As String
            Get
                Return ResourceManager.GetString("Str_DALDARELTool_chm", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_DALDARELTool_Programmeinstellungen() As String
            Get
                Return ResourceManager.GetString("Str_DALDARELTool_Programmeinstellungen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_MACs_im_Netz_haben_sich_geaendert() As String
            Get
                Return ResourceManager.GetString("Str_MACs_im_Netz_haben_sich_geaendert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_MacView_Geraet() As String
            Get
                Return ResourceManager.GetString("Str_MacView_Geraet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Mainform_geschlossen() As String
            Get
                Return ResourceManager.GetString("Str_Mainform_geschlossen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Mainform_Load_ohne_Catch_beendet() As String
            Get
                Return ResourceManager.GetString("Str_Mainform_Load_ohne_Catch_beendet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Mainform_Text() As String
            Get
                Return ResourceManager.GetString("Str_Mainform_Text", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_manually() As String
            Get
                Return ResourceManager.GetString("Str_manually", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Masterport_Gruppe() As String
            Get
                Return ResourceManager.GetString("Str_Masterport_Gruppe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Masterport_Gruppen() As String
            Get
                Return ResourceManager.GetString("Str_Masterport_Gruppen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_MasterSwitch_Datenbank() As String
            Get
                Return ResourceManager.GetString("Str_MasterSwitch_Datenbank", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_MasterSwitch_Konfiguration_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_MasterSwitch_Konfiguration_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Maximalstrom() As String
            Get
                Return ResourceManager.GetString("Str_Maximalstrom", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Maximalwert_ueberschritten() As String
            Get
                Return ResourceManager.GetString("Str_Maximalwert_ueberschritten", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Menu() As String
            Get
                Return ResourceManager.GetString("Str_Menu", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_merged_Art_Net_Daten_Komma_() As String
            Get
                Return ResourceManager.GetString("Str_merged_Art_Net_Daten_Komma_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Mergemodes_Port_() As String
            Get
                Return ResourceManager.GetString("Str_Mergemodes_Port_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Milli() As String
            Get
                Return ResourceManager.GetString("Str_Milli", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Mindestens_ein_Kreis_muss_gesetzt_sein() As String
            Get
                Return ResourceManager.GetString("Str_Mindestens_ein_Kreis_muss_gesetzt_sein", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Mindestens_ein_physikalisches_Geraet_ist_schon_in_der_Gruppenliste() As String
            Get
                Return ResourceManager.GetString("Str_Mindestens_ein_physikalisches_Geraet_ist_schon_in_der_Gruppenliste", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Mindestens_eine_IP_Adresse_hat_sich_geaendert() As String
            Get
                Return ResourceManager.GetString("Str_Mindestens_eine_IP_Adresse_hat_sich_geaendert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Modus() As String
            Get
                Return ResourceManager.GetString("Str_Modus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Moeglicherweise_ist_ein() As String
            Get
                Return ResourceManager.GetString("Str_Moeglicherweise_ist_ein", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
