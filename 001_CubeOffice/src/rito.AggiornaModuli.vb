' Connects the host form to several separately built library modules so that they share its
' settings. aggiornaModuli first registers callbacks for the data folder and for localized file
' lookup. It then copies the product name, file extensions and a few other strings into each
' library's own global store, addressed by integer index. The same host values go to every
' library, so a library reads them only from what was pushed here. A separate boolean property
' holds a flag for hiding 3D faces.
Imports CubeDoc


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ' CLASSI - TRIANGOLAZIONE


    Public Property NascondiFacce3D As Boolean
        Get
            ' Returns the stored flag directly, with no computation.
            Return _NascondiFacce3D
        End Get
        Set(value As Boolean)
            ' Only stores the flag; nothing in this setter refreshes a view or raises an event.
            _NascondiFacce3D = value
        End Set
    End Property

    ''' <summary>
    ''' The folder and localization setters take method references (AddressOf), so libraries call
    ''' back into var_globalGPS and get current results each time. The setExternalStrValue calls
    ''' instead pass values read at this moment, so later changes reach the libraries only if this
    ''' method runs again.
    ''' </summary>
    Public Sub aggiornaModuli()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '''mettere qua i delegate functions che devono puntare al
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'project library AppShared
        AppShared.FolderSetter.setExternalGetDataFolder(AddressOf var_globalGPS.GetDataFolder)
        'project library ActivationCube (cartella del file di attivazione)
        ActivationCube.Obsolete_FolderSetter_ActivationCube.FolderSetter.setExternalGetDataFolder(AddressOf var_globalGPS.GetDataFolder)
        'directory library ThEditor
        ThEditor.LocalizedFileSetter.LocalizedFileSetter.setExternalGetLocalized(AddressOf var_globalGPS.GetLocalizedFile)
        'directory library LibrettoMisure
        LibrettoMisure.LocalizedFileSetter.LocalizedFileSetter.setExternalGetLocalized(AddressOf var_globalGPS.GetLocalizedFile)
        ' Indices 0 to 3 follow the same order in every library here: product name, file
        ' extension, template extension, backup extension. Changing one library's order would
        ' mismatch what it stores at each slot.
        ThEditor.globalVariables_ThEditor.globalVariables.setExternalStrValue(0, var_globalGPS.NomeProdotto)
        ThEditor.globalVariables_ThEditor.globalVariables.setExternalStrValue(1, var_globalGPS.fileExtens)
        ThEditor.globalVariables_ThEditor.globalVariables.setExternalStrValue(2, var_globalGPS.templateExtens)
        ThEditor.globalVariables_ThEditor.globalVariables.setExternalStrValue(3, var_globalGPS.backupExtens)
        'directory library Pregeo1060
        Pregeo1060.globalVariables_Pregeo1060.globalVariables.setExternalStrValue(0, var_globalGPS.NomeProdotto)
        Pregeo1060.globalVariables_Pregeo1060.globalVariables.setExternalStrValue(1, var_globalGPS.fileExtens)
        Pregeo1060.globalVariables_Pregeo1060.globalVariables.setExternalStrValue(2, var_globalGPS.templateExtens)
        Pregeo1060.globalVariables_Pregeo1060.globalVariables.setExternalStrValue(3, var_globalGPS.backupExtens)
        ' Only Pregeo1060 receives the registry key, in slot 4.
        Pregeo1060.globalVariables_Pregeo1060.globalVariables.setExternalStrValue(4, var_globalGPS.ChiaveRegistroN)
        'directory library Activation
        ActivationCube.globalVariables_ActivationCube.globalVariables.setExternalStrValue(0, var_globalGPS.NomeProdotto)
        ' ActivationCube has already received the data folder callback above; here it gets the
        ' shared string slots as well.
        ActivationCube.globalVariables_ActivationCube.globalVariables.setExternalStrValue(1, var_globalGPS.fileExtens)
        ActivationCube.globalVariables_ActivationCube.globalVariables.setExternalStrValue(2, var_globalGPS.templateExtens)
        ActivationCube.globalVariables_ActivationCube.globalVariables.setExternalStrValue(3, var_globalGPS.backupExtens)
        'directory library MappeInternet
        MappeInternet.globalVariables_MappeInternet.globalVariables.setExternalStrValue(0, var_globalGPS.NomeProdotto)
        MappeInternet.globalVariables_MappeInternet.globalVariables.setExternalStrValue(1, var_globalGPS.fileExtens)
        MappeInternet.globalVariables_MappeInternet.globalVariables.setExternalStrValue(2, var_globalGPS.templateExtens)
        MappeInternet.globalVariables_MappeInternet.globalVariables.setExternalStrValue(3, var_globalGPS.backupExtens)

        'directory library Architettura punti
        ArchPunti.globalVariables_ArchPunti.globalVariables.setExternalStrValue(0, var_globalGPS.NomeProdotto)
        ' Same four-slot layout as the other libraries, so ArchPunti gets no extra value.
        ArchPunti.globalVariables_ArchPunti.globalVariables.setExternalStrValue(1, var_globalGPS.fileExtens)
        ArchPunti.globalVariables_ArchPunti.globalVariables.setExternalStrValue(2, var_globalGPS.templateExtens)
        ArchPunti.globalVariables_ArchPunti.globalVariables.setExternalStrValue(3, var_globalGPS.backupExtens)
        'directory library RefSystemDatum
        RefSystemDatum.globalVariables_RefSystemDatum.globalVariables.setExternalStrValue(0, var_globalGPS.NomeProdotto)
        RefSystemDatum.globalVariables_RefSystemDatum.globalVariables.setExternalStrValue(1, var_globalGPS.fileExtens)
        RefSystemDatum.globalVariables_RefSystemDatum.globalVariables.setExternalStrValue(2, var_globalGPS.templateExtens)
        RefSystemDatum.globalVariables_RefSystemDatum.globalVariables.setExternalStrValue(3, var_globalGPS.backupExtens)
        'directory library LibrettoMisure
        LibrettoMisure.globalVariables_LibrettiMisure.globalVariables.setExternalStrValue(0, var_globalGPS.NomeProdotto)
        LibrettoMisure.globalVariables_LibrettiMisure.globalVariables.setExternalStrValue(1, var_globalGPS.fileExtens)
        LibrettoMisure.globalVariables_LibrettiMisure.globalVariables.setExternalStrValue(2, var_globalGPS.templateExtens)
        LibrettoMisure.globalVariables_LibrettiMisure.globalVariables.setExternalStrValue(3, var_globalGPS.backupExtens)
        ' Slot 4 means something different in this library: it holds the temporary directory,
        ' which comes from var_global rather than var_globalGPS.
        LibrettoMisure.globalVariables_LibrettiMisure.globalVariables.setExternalStrValue(4, var_global.ThpTempDir)
        ' The language code is a separate integer slot. checkLanguage() runs once here, so this
        ' value does not change in LibrettoMisure until aggiornaModuli is called again.
        LibrettoMisure.globalVariables_LibrettiMisure.globalVariables.setExternalIntValue(0, checkLanguage())
    End Sub
End Class 'rito
