Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    Partial Friend Class Strings

        Friend Shared ReadOnly Property Str_mouse_button() As String
            Get
                Return ResourceManager.GetString("Str_mouse_button", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_MPRMparameter_props() As String
            Get
                Return ResourceManager.GetString("Str_MPRMparameter_props", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_My() As String
            Get
                Return ResourceManager.GetString("Str_My", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Nein() As String
            Get
                Return ResourceManager.GetString("Str_Nein", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Netzwerk() As String
            Get
                Return ResourceManager.GetString("Str_Netzwerk", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Netzwerk_Berechtigung() As String
            Get
                Return ResourceManager.GetString("Str_Netzwerk_Berechtigung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Netzwerk_Snapshot_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Netzwerk_Snapshot_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Netzwerk_Tab() As String
            Get
                Return ResourceManager.GetString("Str_Netzwerk_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Netzwerk_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_Netzwerk_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Netzwerkfehler() As String
            Get
                Return ResourceManager.GetString("Str_Netzwerkfehler", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Netzwerktimeouts() As String
            Get
                Return ResourceManager.GetString("Str_Netzwerktimeouts", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Neue_Firmwarerevision() As String
            Get
                Return ResourceManager.GetString("Str_Neue_Firmwarerevision", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_neue_Gruppe_erstellen() As String
            Get
                Return ResourceManager.GetString("Str_neue_Gruppe_erstellen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Neue_MasterSwitch_Datenbank_wurde_gespeichert() As String
            Get
                Return ResourceManager.GetString("Str_Neue_MasterSwitch_Datenbank_wurde_gespeichert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Neues_Passwort() As String
            Get
                Return ResourceManager.GetString("Str_Neues_Passwort", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Neues_Passwort_wiederholen() As String
            Get
                Return ResourceManager.GetString("Str_Neues_Passwort_wiederholen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Neustart_erforderlich() As String
            Get
                Return ResourceManager.GetString("Str_Neustart_erforderlich", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_New_Value() As String
            Get
                Return ResourceManager.GetString("Str_New_Value", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_nicht_gemeldet() As String
            Get
                Return ResourceManager.GetString("Str_nicht_gemeldet", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_nicht_im_System32_Verzeichnis() As String
            Get
                Return ResourceManager.GetString("Str_nicht_im_System32_Verzeichnis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_nicht_verfuegbar() As String
            Get
                Return ResourceManager.GetString("Str_nicht_verfuegbar", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Nichterreichbare_IP_Adressen_aus_den_Gruppeninformationen_entfernen() As String
            Get
                Return ResourceManager.GetString("Str_Nichterreichbare_IP_Adressen_aus_den_Gruppeninformationen_entfernen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Nichterreichbare_IP_Adressen_aus_der_Gruppendatenbank_entfernt() As String
            Get
                Return ResourceManager.GetString("Str_Nichterreichbare_IP_Adressen_aus_der_Gruppendatenbank_entfernt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_normal() As String
            Get
                Return ResourceManager.GetString("Str_normal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Normale_Last() As String
            Get
                Return ResourceManager.GetString("Str_Normale_Last", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Nun_wird_die_Firmwaredatei_zum_ausgewaehlten_Geraet_uebertragen_Alle_Einstellungen() As String
            Get
                Return ResourceManager.GetString("Str_Nun_wird_die_Firmwaredatei_zum_ausgewaehlten_Geraet_uebertragen_Alle_Einstellung" & _
                        "en", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Nun_wird_die_UBEA_Datei_zum_ausgewaehlten() As String
            Get
                Return ResourceManager.GetString("Str_Nun_wird_die_UBEA_Datei_zum_ausgewaehlten", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Nur_fuer_DALDAREL_MasterGate() As String
            Get
                Return ResourceManager.GetString("Str_Nur_fuer_DALDAREL_MasterGate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Nur_fuer_MasterPortPSU() As String
            Get
                Return ResourceManager.GetString("Str_Nur_fuer_MasterPortPSU", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_oeffnen() As String
            Get
                Return ResourceManager.GetString("Str_oeffnen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_off() As String
            Get
                Return ResourceManager.GetString("Str_off", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_off1() As String
            Get
                Return ResourceManager.GetString("Str_off1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_on() As String
            Get
                Return ResourceManager.GetString("Str_on", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_only_for_devices_in_data_exchange() As String
            Get
                Return ResourceManager.GetString("Str_only_for_devices_in_data_exchange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Output1_geschalten_von() As String
            Get
                Return ResourceManager.GetString("Str_Output1_geschalten_von", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Output2_geschalten_von() As String
            Get
                Return ResourceManager.GetString("Str_Output2_geschalten_von", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Parameter_Tab() As String
            Get
                Return ResourceManager.GetString("Str_Parameter_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Parameter_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_Parameter_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Parameter_Uebernahme_von_hier() As String
            Get
                Return ResourceManager.GetString("Str_Parameter_Uebernahme_von_hier", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Parameterdatei_erstellen() As String
            Get
                Return ResourceManager.GetString("Str_Parameterdatei_erstellen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Parameterdatei_erstellt() As String
            Get
                Return ResourceManager.GetString("Str_Parameterdatei_erstellt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Parameterset_Name() As String
            Get
                Return ResourceManager.GetString("Str_Parameterset_Name", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Parameterset_Nummer() As String
            Get
                Return ResourceManager.GetString("Str_Parameterset_Nummer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Passwort_falsch() As String
            Get
                Return ResourceManager.GetString("Str_Passwort_falsch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Passwort_zu_lang() As String
            Get
                Return ResourceManager.GetString("Str_Passwort_zu_lang", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Polling_an() As String
            Get
                Return ResourceManager.GetString("Str_Polling_an", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Polling_an_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Polling_an_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Polling_aus() As String
            Get
                Return ResourceManager.GetString("Str_Polling_aus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Polling_aus_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Polling_aus_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Port_Konfiguration() As String
            Get
                Return ResourceManager.GetString("Str_Port_Konfiguration", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Primaere_24V_groesserals_26V() As String
            Get
                Return ResourceManager.GetString("Str_Primaere_24V_groesserals_26V", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Primaere_24V_kleinerals_20V() As String
            Get
                Return ResourceManager.GetString("Str_Primaere_24V_kleinerals_20V", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Primaere_24V_kleinerals_2V() As String
            Get
                Return ResourceManager.GetString("Str_Primaere_24V_kleinerals_2V", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Primaere_Spannung() As String
            Get
                Return ResourceManager.GetString("Str_Primaere_Spannung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Primaerspannung_fehlt() As String
            Get
                Return ResourceManager.GetString("Str_Primaerspannung_fehlt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Primaerspannung_unter_20V() As String
            Get
                Return ResourceManager.GetString("Str_Primaerspannung_unter_20V", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Priority() As String
            Get
                Return ResourceManager.GetString("Str_Priority", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Profibus() As String
            Get
                Return ResourceManager.GetString("Str_Profibus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Profibus_Tab() As String
            Get
                Return ResourceManager.GetString("Str_Profibus_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Profibus_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_Profibus_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_ProfibusRC_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_ProfibusRC_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Programm_reinitialisiert_Neustart_erforderlich() As String
            Get
                Return ResourceManager.GetString("Str_Programm_reinitialisiert_Neustart_erforderlich", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Programmeinstellungen_auf_Ausgangswerte_zurueckgesetzt() As String
            Get
                Return ResourceManager.GetString("Str_Programmeinstellungen_auf_Ausgangswerte_zurueckgesetzt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Programmeinstellungen_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Programmeinstellungen_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Programmeinstellungen_wurden_gespeichert() As String
            Get
                Return ResourceManager.GetString("Str_Programmeinstellungen_wurden_gespeichert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Programmstart_am() As String
            Get
                Return ResourceManager.GetString("Str_Programmstart_am", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Programmstop_am() As String
            Get
                Return ResourceManager.GetString("Str_Programmstop_am", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Programmversion() As String
            Get
                Return ResourceManager.GetString("Str_Programmversion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Project() As String
            Get
                Return ResourceManager.GetString("Str_Project", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Protokollfehler() As String
            Get
                Return ResourceManager.GetString("Str_Protokollfehler", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_PSU_Tab() As String
            Get
                Return ResourceManager.GetString("Str_PSU_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_PSU_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_PSU_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Puffer() As String
            Get
                Return ResourceManager.GetString("Str_Puffer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Rangierung() As String
            Get
                Return ResourceManager.GetString("Str_Rangierung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Rangierung_Port() As String
            Get
                Return ResourceManager.GetString("Str_Rangierung_Port", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Rangierung_props() As String
            Get
                Return ResourceManager.GetString("Str_Rangierung_props", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Rangierung_Tab() As String
            Get
                Return ResourceManager.GetString("Str_Rangierung_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Rangierung_Tab_Bitmap() As String
            Get
                Return ResourceManager.GetString("Str_Rangierung_Tab_Bitmap", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Rangierung_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_Rangierung_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Rangierung2() As String
            Get
                Return ResourceManager.GetString("Str_Rangierung2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_rechts() As String
            Get
                Return ResourceManager.GetString("Str_rechts", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Registry_error_Number_of_Entries_for_IP_and_Subnet_dont_match() As String
            Get
                Return ResourceManager.GetString("Str_Registry_error_Number_of_Entries_for_IP_and_Subnet_dont_match", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Remotekonfiguration_an() As String
            Get
                Return ResourceManager.GetString("Str_Remotekonfiguration_an", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Remotekonfiguration_aus() As String
            Get
                Return ResourceManager.GetString("Str_Remotekonfiguration_aus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Reset() As String
            Get
                Return ResourceManager.GetString("Str_Reset", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Reset_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Reset_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Revisionsfehler_fuer() As String
            Get
                Return ResourceManager.GetString("Str_Revisionsfehler_fuer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_RMMerge_Tab() As String
            Get
                Return ResourceManager.GetString("Str_RMMerge_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_RMMerge_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_RMMerge_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_RMProtlen_Tab() As String
            Get
                Return ResourceManager.GetString("Str_RMProtlen_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_RMProtlen_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_RMProtlen_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_RMTimeout_Tab() As String
            Get
                Return ResourceManager.GetString("Str_RMTimeout_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_RMTimeout_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_RMTimeout_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Routing() As String
            Get
                Return ResourceManager.GetString("Str_Routing", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Routing_Tab() As String
            Get
                Return ResourceManager.GetString("Str_Routing_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Routing_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_Routing_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Running() As String
            Get
                Return ResourceManager.GetString("Str_Running", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_RX_Dropped_Pakete() As String
            Get
                Return ResourceManager.GetString("Str_RX_Dropped_Pakete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_sACN_Universe() As String
            Get
                Return ResourceManager.GetString("Str_sACN_Universe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Scan() As String
            Get
                Return ResourceManager.GetString("Str_Scan", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Schaltstatus() As String
            Get
                Return ResourceManager.GetString("Str_Schaltstatus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Schaltzustand() As String
            Get
                Return ResourceManager.GetString("Str_Schaltzustand", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_schreibe_Startaddressen() As String
            Get
                Return ResourceManager.GetString("Str_schreibe_Startaddressen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Sekundaere_24V_groesserals_26V() As String
            Get
                Return ResourceManager.GetString("Str_Sekundaere_24V_groesserals_26V", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Sekundaere_24V_kleinerals_18V() As String
            Get
                Return ResourceManager.GetString("Str_Sekundaere_24V_kleinerals_18V", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Sekunde() As String
            Get
                Return ResourceManager.GetString("Str_Sekunde", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Select_Port_View() As String
            Get
                Return ResourceManager.GetString("Str_Select_Port_View", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_sende_Daten_Komma_() As String
            Get
                Return ResourceManager.GetString("Str_sende_Daten_Komma_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Senden_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Senden_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Sendeprotokoll_Laenge_Port_() As String
            Get
                Return ResourceManager.GetString("Str_Sendeprotokoll_Laenge_Port_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Sendeprotokoll_Laengen() As String
            Get
                Return ResourceManager.GetString("Str_Sendeprotokoll_Laengen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Senderate() As String
            Get
                Return ResourceManager.GetString("Str_Senderate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_sendet_() As String
            Get
                Return ResourceManager.GetString("Str_sendet_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Servicepasswort_ok() As String
            Get
                Return ResourceManager.GetString("Str_Servicepasswort_ok", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Settings_der_Geraete_wirklich_umstellen() As String
            Get
                Return ResourceManager.GetString("Str_Settings_der_Geraete_wirklich_umstellen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Shutdown_requested_bye() As String
            Get
                Return ResourceManager.GetString("Str_Shutdown_requested_bye", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Siehe_Debug_txt() As String
            Get
                Return ResourceManager.GetString("Str_Siehe_Debug_txt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Slave_Parameter_Sets() As String
            Get
                Return ResourceManager.GetString("Str_Slave_Parameter_Sets", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_SLX_Tab() As String
            Get
                Return ResourceManager.GetString("Str_SLX_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_SLX_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_SLX_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Soll_das_ausgewaehlte_Geraet_jetzt_auf_Werkseinstellungen_gesetzt_werden() As String
            Get
                Return ResourceManager.GetString("Str_Soll_das_ausgewaehlte_Geraet_jetzt_auf_Werkseinstellungen_gesetzt_werden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Soll_das_ausgewaehlte_Geraet_jetzt_zurueckgesetzt_werden() As String
            Get
                Return ResourceManager.GetString("Str_Soll_das_ausgewaehlte_Geraet_jetzt_zurueckgesetzt_werden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Soll_fuer_das_ausgewaehlte_Geraet_jetzt_die_Zeit_synchronisiert_werden() As String
            Get
                Return ResourceManager.GetString("Str_Soll_fuer_das_ausgewaehlte_Geraet_jetzt_die_Zeit_synchronisiert_werden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Sortierung() As String
            Get
                Return ResourceManager.GetString("Str_Sortierung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Spannung() As String
            Get
                Return ResourceManager.GetString("Str_Spannung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Speichern() As String
            Get
                Return ResourceManager.GetString("Str_Speichern", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Speichern1() As String
            Get
                Return ResourceManager.GetString("Str_Speichern1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Sprache() As String
            Get
                Return ResourceManager.GetString("Str_Sprache", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Statisch() As String
            Get
                Return ResourceManager.GetString("Str_Statisch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Status() As String
            Get
                Return ResourceManager.GetString("Str_Status", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Statusansicht() As String
            Get
                Return ResourceManager.GetString("Str_Statusansicht", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Stimmungsspeicher() As String
            Get
                Return ResourceManager.GetString("Str_Stimmungsspeicher", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Stimmungsspeicher_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_Stimmungsspeicher_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Stop_Identifizieren() As String
            Get
                Return ResourceManager.GetString("Str_Stop_Identifizieren", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Strom_groesserals_Maximalstrom() As String
            Get
                Return ResourceManager.GetString("Str_Strom_groesserals_Maximalstrom", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Strom_kleinerals_0_komma_1_A() As String
            Get
                Return ResourceManager.GetString("Str_Strom_kleinerals_0_komma_1_A", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_stumm() As String
            Get
                Return ResourceManager.GetString("Str_stumm", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Suchparameter_Experten_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Suchparameter_Experten_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Summe() As String
            Get
                Return ResourceManager.GetString("Str_Summe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Tag() As String
            Get
                Return ResourceManager.GetString("Str_Tag", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Tage() As String
            Get
                Return ResourceManager.GetString("Str_Tage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Talk2Me_Polling_an() As String
            Get
                Return ResourceManager.GetString("Str_Talk2Me_Polling_an", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Teleskop() As String
            Get
                Return ResourceManager.GetString("Str_Teleskop", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Teleskopnummer() As String
            Get
                Return ResourceManager.GetString("Str_Teleskopnummer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Temperaturansicht() As String
            Get
                Return ResourceManager.GetString("Str_Temperaturansicht", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Testpakete_Komma_() As String
            Get
                Return ResourceManager.GetString("Str_Testpakete_Komma_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Texteingabe() As String
            Get
                Return ResourceManager.GetString("Str_Texteingabe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Textpakete_Komma_() As String
            Get
                Return ResourceManager.GetString("Str_Textpakete_Komma_", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Tippfehler() As String
            Get
                Return ResourceManager.GetString("Str_Tippfehler", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Tooltip_Kreis() As String
            Get
                Return ResourceManager.GetString("Str_Tooltip_Kreis", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Tooltip_Wert() As String
            Get
                Return ResourceManager.GetString("Str_Tooltip_Wert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Tor() As String
            Get
                Return ResourceManager.GetString("Str_Tor", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Transfer_abgebrochen() As String
            Get
                Return ResourceManager.GetString("Str_Transfer_abgebrochen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Treppe() As String
            Get
                Return ResourceManager.GetString("Str_Treppe", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Typ() As String
            Get
                Return ResourceManager.GetString("Str_Typ", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_UBEA_fuer_die_ausgewaehlten_Geraete_aendern() As String
            Get
                Return ResourceManager.GetString("Str_UBEA_fuer_die_ausgewaehlten_Geraete_aendern", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_UBEA_Updates_fertig() As String
            Get
                Return ResourceManager.GetString("Str_UBEA_Updates_fertig", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_UBEA_Upload_Fehler_fuer() As String
            Get
                Return ResourceManager.GetString("Str_UBEA_Upload_Fehler_fuer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_ueber_oder_Unterspannung() As String
            Get
                Return ResourceManager.GetString("Str_ueber_oder_Unterspannung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_ueberlast_von_Messung() As String
            Get
                Return ResourceManager.GetString("Str_ueberlast_von_Messung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_uebernehme_fuer() As String
            Get
                Return ResourceManager.GetString("Str_uebernehme_fuer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_unbekannt() As String
            Get
                Return ResourceManager.GetString("Str_unbekannt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_unbekanntes() As String
            Get
                Return ResourceManager.GetString("Str_unbekanntes", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_unbekanntes_Protokoll() As String
            Get
                Return ResourceManager.GetString("Str_unbekanntes_Protokoll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_unbestimmt() As String
            Get
                Return ResourceManager.GetString("Str_unbestimmt", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Ungueltiges_Zeichen_im_XML_Stream_Abbruch() As String
            Get
                Return ResourceManager.GetString("Str_Ungueltiges_Zeichen_im_XML_Stream_Abbruch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Update_Erfolg_konnte_nicht_geprueft_werden_Bitte_reduzieren_Sie_die_Netzwerklast() As String
            Get
                Return ResourceManager.GetString("Str_Update_Erfolg_konnte_nicht_geprueft_werden_Bitte_reduzieren_Sie_die_Netzwerklast", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Update_fertig() As String
            Get
                Return ResourceManager.GetString("Str_Update_fertig", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Update_fertig_fuer() As String
            Get
                Return ResourceManager.GetString("Str_Update_fertig_fuer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Update_kann_nicht_ausgefuehrt_werden() As String
            Get
                Return ResourceManager.GetString("Str_Update_kann_nicht_ausgefuehrt_werden", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Updatefehler() As String
            Get
                Return ResourceManager.GetString("Str_Updatefehler", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Updatefehler_Remote_Steuerung_aus() As String
            Get
                Return ResourceManager.GetString("Str_Updatefehler_Remote_Steuerung_aus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Upload_Fehler() As String
            Get
                Return ResourceManager.GetString("Str_Upload_Fehler", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Upload_Fehler_fuer() As String
            Get
                Return ResourceManager.GetString("Str_Upload_Fehler_fuer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Veraltete_Parameterdatei_einige_Parameter_fehlen() As String
            Get
                Return ResourceManager.GetString("Str_Veraltete_Parameterdatei_einige_Parameter_fehlen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_verbunden_mit() As String
            Get
                Return ResourceManager.GetString("Str_verbunden_mit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Verfuegbare_Kanaele() As String
            Get
                Return ResourceManager.GetString("Str_Verfuegbare_Kanaele", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_verlorene_Replies() As String
            Get
                Return ResourceManager.GetString("Str_verlorene_Replies", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_verworfene_Pakete() As String
            Get
                Return ResourceManager.GetString("Str_verworfene_Pakete", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_View_Tab() As String
            Get
                Return ResourceManager.GetString("Str_View_Tab", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_View_Tabname() As String
            Get
                Return ResourceManager.GetString("Str_View_Tabname", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_von_hier_uebernehmen() As String
            Get
                Return ResourceManager.GetString("Str_von_hier_uebernehmen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Vorhandene_Gruppe_ueberschreiben() As String
            Get
                Return ResourceManager.GetString("Str_Vorhandene_Gruppe_ueberschreiben", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_vorhandene_lokale_Einstellung_ueberschreiben_Fragezeichen() As String
            Get
                Return ResourceManager.GetString("Str_vorhandene_lokale_Einstellung_ueberschreiben_Fragezeichen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Waehle_den_Speicherort_aus() As String
            Get
                Return ResourceManager.GetString("Str_Waehle_den_Speicherort_aus", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_WAN_Flag_setzen() As String
            Get
                Return ResourceManager.GetString("Str_WAN_Flag_setzen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Wendelumschaltung() As String
            Get
                Return ResourceManager.GetString("Str_Wendelumschaltung", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Werkseinstellungen() As String
            Get
                Return ResourceManager.GetString("Str_Werkseinstellungen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Werkseinstellungen_geladen() As String
            Get
                Return ResourceManager.GetString("Str_Werkseinstellungen_geladen", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Werkseinstellungen_Menuitem() As String
            Get
                Return ResourceManager.GetString("Str_Werkseinstellungen_Menuitem", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Wert() As String
            Get
                Return ResourceManager.GetString("Str_Wert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Wert_0x() As String
            Get
                Return ResourceManager.GetString("Str_Wert_0x", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Wert_ausserhalb_des_Definitionsbereiches() As String
            Get
                Return ResourceManager.GetString("Str_Wert_ausserhalb_des_Definitionsbereiches", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Str_Wiederholen() As String
            Get
                Return ResourceManager.GetString("Str_Wiederholen", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
