''' <summary>
''' Holds the user-interface texts for one language, chosen once in the constructor from the
''' culture's two-letter ISO code: one table for de, one for nl, and English for any other code.
''' Every branch adds the same six keys, so a key is found in one language exactly when it exists in
''' all of them. GetString is the only way to read the table, and it falls back to the caller's
''' default for any other name.
''' </summary>
Public Class ResStrings
    Private MyStrings As Hashtable

    ''' <summary>
    ''' Hashtable returns Nothing for an absent key, which this turns into DefaultString. A stored
    ''' text is returned unchanged, so MSGINSTALL still contains its %progname% token.
    ''' </summary>
    Public Function GetString(ByVal Name As String, ByVal DefaultString As String) As String
        If MyStrings.Item(Name) Is Nothing Then
            Return DefaultString
        Else
            Return MyStrings.Item(Name)
        End If
    End Function

    Public Sub New(ByVal lng As System.Globalization.CultureInfo)
        MyStrings = New Hashtable

        ' ToLower guards against case differences in the code. Only the language part is compared,
        ' so de-AT and de-CH both get the German texts.
        If lng.TwoLetterISOLanguageName.ToLower = "de" Then
            MyStrings.Add("INSTALL", "Installieren")
            MyStrings.Add("CLOSE", "Beenden")
            MyStrings.Add("PLUGINCOL", "Plugin Verzeichnis")
            MyStrings.Add("NAMECOL", "Name")
            MyStrings.Add("MSGINSTALL", "Folgende Plugins für %progname% wurden installiert:")
            MyStrings.Add("HINWEIS", "Auf der linken Seite finden Sie die verschiedenen Programme für die Plugins verfügbar sind. Programme die automatisch gefunden wurden sind in der Liste bereits ausgewählt. Sollte eines Ihrer Programme nicht ausgewählt sein, so können Sie das Installationsverzeichnis auch manuell durch einen Doppelklick auf das entsprechende Programm auswählen.")
        ElseIf lng.TwoLetterISOLanguageName.ToLower = "nl" Then
            MyStrings.Add("INSTALL", "Installeren")
            MyStrings.Add("CLOSE", "Stoppen")
            MyStrings.Add("NAMECOL", "Naam")
            MyStrings.Add("PLUGINCOL", "Plugin directorie")
            MyStrings.Add("MSGINSTALL", "Volgende plugins voor %progname% werden geïnstalleerd: ")
            MyStrings.Add("HINWEIS", "Aan de linkerkant kan u de verschillende programma’s die voor de plugin beschikbaar zijn vinden.  De programma’s die automatisch gevonden werden zijn in de lijst reeds geselecteerd.  Indien er één van uw programma’s niet geselecteerd werd, kan u de installatie directorie voor dit programma manueel toevoegen door de programmanaam te dubbelklikken.")
        Else
            MyStrings.Add("INSTALL", "Install")
            MyStrings.Add("CLOSE", "Close")
            MyStrings.Add("NAMECOL", "Name")
            MyStrings.Add("PLUGINCOL", "Plugin path")
            MyStrings.Add("MSGINSTALL", "The following plugins for %progname% has been installed: ")
            MyStrings.Add("HINWEIS", "On the left side you will find the different available plugins. Programs which has been found automatically are already selected. When one of your programs is not selected you can select the installation directory manually with a double click on the program name.")
        End If
    End Sub

End Class
