''' <summary>
''' Holds every user-facing message. The fields start with English text, and SetLangIta overwrites
''' them with Italian. Any value read into another variable before that call stays English.
''' </summary>
Friend Module STRINGS
    Public ConsoleCopyright As String =
"*** Copyright (c) 2024 Example Author - See license on downloads.example" & vbCrLf &
"*** Free for personal use, needs a license for the comercial use."


    ''' <summary>
    ''' The help text puts the assembly name into the syntax line when the module is initialized. It
    ''' ends on the current-options heading with nothing after it.
    ''' </summary>
    Public ConsoleHelp As String =
        "*** Syntax:" & vbCrLf &
        Reflection.Assembly.GetExecutingAssembly().GetName().Name & " [SWITCHES]" & vbTab &
        "<an .EML file> <a second .EML file> etc." & vbCrLf &
        "<a file> etc." & vbTab & vbTab &
        "one or more .EML filenames, separated by spaces, from wich extract attachments." & vbCrLf &
        vbTab & vbTab & vbTab & "The list can contain wildcards as * or ? and relative paths." & vbCrLf &
        "--license" & vbTab & vbTab & vbTab & "Open file LICENSE.txt containing the license agreement." & vbCrLf &
        "--readme" & vbTab & vbTab & vbTab & "Open file README.html containing a short guide on use and installation." & vbCrLf &
        "--log" & vbTab & vbTab & vbTab & "Open log file (stored in user's documents folder)." & vbCrLf &
        "*** PERMANENT OPTIONS switches (once setted, remain saved):" & vbCrLf &
        "-s      |--silent" & vbTab & "Do not write any output" & vbCrLf &
        "-v      |--verbose" & vbTab & "Write complete output." & vbCrLf &
        "-sj     |--skipjunk" & vbTab & "Skip possibly junk files with extension .p7s and .xml" & vbCrLf &
        "-ns     |--noskip" & vbTab & "Process (not skip) all files." & vbCrLf &
        "-r      |--recursive" & vbTab & "Extract files recursively (incapsulated .eml and .zip files." & vbCrLf &
        "-nr     |--norec" & vbTab & "Not extract recursively." & vbCrLf &
        "-dl     |--desklink" & vbTab & "Create a link on desktop on every run (WIN)." & vbCrLf &
            "-nl     |--nolink" & vbTab & "Not create a link on desktop (WIN)." & vbCrLf &
        "-cs     |--subdir" & vbTab & "Create a subdir in which to extract the files." & vbCrLf &
        "-nd     |--nodir" & vbTab & "Not create a subdir, extract files where they are" & vbCrLf &
        "*** CURRENT OPTIONS are:"



    ''' <summary>
    ''' From here on the fields have no As clause, so under Visual Basic rules they are typed
    ''' Object; each holds a String.
    ''' </summary>
    Public ConsoleLanguage = "Current language: "

    ''' <summary>
    ''' Ends with a space so that detail text can follow directly.
    ''' </summary>
    Public ConsoleError = "! Error "

    Public Main_BLOCKINGERRORCREATINGDIRCTORY =
                      "Unable to start program, unable to create the main dir: "


    ''' <summary>
    ''' Program shows this in two cases: when no arguments are given, and when none of them matches
    ''' an existing file.
    ''' </summary>
    Public MainNoArguments = "No arguments or file to process. Use --help or -h to get help"
    Public MainProcessingFile = "Processing file "

    Public MainWarningTooManyFilesOpened = "! WARNING: Exceeded the limit of files to open: "
    'Parte in una sessione elaborando i files elaborati sono n.  
    Public MainProcessedXFIles = "Processed files are n. "
    'Parte in una sessione elaborando i file estratti sono n.  
    Public MainExtracedXFIles = "Extracted files are n. "

    ''' <summary>
    ''' The attachment, embedded-EML, skip and zip messages end with a space, so a file name or path
    ''' can follow directly.
    ''' </summary>
    Public MainConvertedIn = "converted in "
    Public MainFound = "found "
    Public MainAttachSaved = "Attachment saved to: "
    Public MainEMLSaved = "Embedded EML saved to: "
    Public MainSkipped = "Skipped junk file: "
    Public MainFoundZipFile = "Found zip file to extract: "
    Public MainZipSaved = "zip file saved as/to: "

    ''' <summary>
    ''' AddOrUpdateAppSettings follows this directly with the exception text, with no separator
    ''' between them.
    ''' </summary>
    Public OptionsWriteError = "writing app settings"
    Public OptionsValueError = "the options is out of range "
    ''' <summary>
    ''' The option labels end with "=&gt; ". They read as labels for a following value, such as the
    ''' "ON" or "OFF" returned by the MyOptions Get...State functions.
    ''' </summary>
    Public OptionsSilent = "Auto silent => "
    Public OptionsSkipJunk = "Auto skip p7s & .xml files => "
    Public OptionsRecursive = "Auto recursive extract => "
    Public OptionLinkOnDesktop = "Shortcut created on desktop => "
    Public OptionCreateSubdir = "Create subdir where extract => "


    ''' <summary>
    ''' The file messages end with ": " so a file name can follow.
    ''' </summary>
    Public FileNotExists = "The file not exists: "
    Public FileGenericError = "The file is corrupted, not accessible or of wrong format: "
    Public FileWrong = "The file has wrong format: "

     Public ConversionError = "during conversion: "


    Public NoAttachments = "The file has not attachment or isn't an .EML file: "

    Public UpdateFound = "Found on the site an update to version "
    Public UpdateNotFound = "The app is yet updated at version "

    ''' <summary>
    ''' GetSiteVersion follows this directly with the URL, which is why it ends with a space.
    ''' </summary>
    Public UpdateError = "updating from site "


    ''' <summary>
    ''' Reassigns every field defined above, including the help text with the assembly name, so
    ''' after one call no English message remains. Calling it again changes nothing. Nothing in this
    ''' module switches back to English.
    ''' </summary>
    Public Sub SetLangIta()
        ConsoleCopyright = "*** Copyright (c) 2024 Example Author - Vedere la licenza su downloads.example" & vbCrLf &
    "*** Gratis per uso personale, per l'uso professionale/commerciale occorre una licenza."


        ConsoleHelp =
        "*** Sintassi:" & vbCrLf &
        Reflection.Assembly.GetExecutingAssembly().GetName().Name & " [OPZIONI]" & vbTab &
        "<un file .EML> <un secondo file .EML> etc." & vbCrLf &
        "<un file> etc." & vbTab & vbTab &
        "uno o più nomi di file, separati da spazi, da cui estrarre gli allegati." & vbCrLf &
        vbTab & vbTab & vbTab & "La lista può contenere caratteri jolly come * o ? e percorsi relativi." & vbCrLf &
        "--license" & vbTab & vbTab & "Apre il file LICENSE.txt contenente l'accordo di licenza." & vbCrLf &
        "--readme" & vbTab & vbTab & "Apri il file README.html contenente una breve guida su uso e installazione." & vbCrLf &
        "--log" & vbTab & vbTab & vbTab & "Apre il file di log (salvato nella cartella documenti dell'utente)." & vbCrLf &
        "*** Opzioni PERMANENTI (una volta impostate, rimangono salvate):" & vbCrLf &
        "-s      |--silent" & vbTab & "Non restituisce nessun output." & vbCrLf &
        "-v      |--verbose" & vbTab & "Restituisce un output completo." & vbCrLf &
        "-sj     |--skipjunk" & vbTab & "Ignora i file possibllmente inutli con estensione .p7s e .xml" & vbCrLf &
        "-ns     |--noskip" & vbTab & "Estrai (non ignora) tutti i file." & vbCrLf &
        "-r      |--recursive" & vbTab & "Estrae i file ricorsivamente (gli .eml incapsulati e i .zip." & vbCrLf &
        "-nr     |--norec" & vbTab & "Non estrae ricorsivamente." & vbCrLf &
        "-dl     |--desklink" & vbTab & "Crea un link sul desktop all'avvio (WIN)." & vbCrLf &
        "-nl     |--nolink" & vbTab & "Non crea un link sul desktop (WIN)." & vbCrLf &
            "-cs     |--subdir" & vbTab & "Crea una sottocartella in cui estrarre i file." & vbCrLf &
        "-nd     |--nodir" & vbTab & "Non crea sottocartelle, estrae i file dove si trovano." & vbCrLf &
        "*** Le OPZIONI CORRENTI sono:"

        ConsoleLanguage = "Linguaggio corrente: "

        ConsoleError = "! Errore "

        Main_BLOCKINGERRORCREATINGDIRCTORY = "Impossibile avviare il programma perché è impossibile creare la directory principale: "

        MainNoArguments = "Nessun argomento o file da esaminare. Scrivere--help or -h per avere aiuto."
        MainProcessingFile = "Esamino il file "
        MainWarningTooManyFilesOpened = "! ATTENZIONE: superato il limite di file da aprire: "

        MainProcessedXFIles = "I files elaborati sono n. "
        MainExtracedXFIles = "I file estratti sono n. "
        ' Unlike the English value, this one begins with a space.
        MainConvertedIn = " convertito in "
        MainFound = "trovato "

        MainAttachSaved = "allegato salvato come: "

        MainEMLSaved = "EML incapsulato salvato come: "
        MainSkipped = "ignoro il file inutile: "
        MainFoundZipFile = "Trovato file zip file da estrarre: "
        MainZipSaved = "file zip salvato come: "

        OptionsWriteError = "scrivendo le opzioni dell'applicazione"
        OptionsValueError = "l'opzione è fuori dalla range previsto "
        OptionsSilent = "Modalità silenziosa => "
        OptionsSkipJunk = "Modo scarto automatico files .p7s  e .xml => "
        OptionsRecursive = "Modo ricorsivo di estrazione => "
        OptionLinkOnDesktop = "Collegamento creato sul desktop =>"
        OptionCreateSubdir = "Crea una sottocartella dove estrarre => "

        FileNotExists = "Il file non esiste: "
        FileGenericError = "Il file è corrotto, non accessibile o di formato errato: "
        FileWrong = "Il file ha un formato errato: "


        ConversionError = "durante la conversione: "
        NoAttachments = "Il file non ha allegati o non è un file .EML valido: "

        UpdateFound = "Trovato sul sito un aggiornamento alla versione"
        UpdateNotFound = "Il programma è già aggiornato alla versione"

        ' As in English, the URL follows this directly.
        UpdateError = "nell'update dal sito "
    End Sub

End Module
