' Two form event handlers read a list of names, scan a text file in the target folder with a
' regex, and sort each match into a table (its name is on the list) or a view (only written to
' debug output). HandleDmlFiles builds one text of per-table entries, rewrites one special table's
' file into a sibling file, and saves the text to a file under the application base directory.
' HandleTables puts each table's captured body through a fixed chain of regex rewrites and
' collects the results into a create-table script and a key/sequence script. Both read input from
' the folder in TargetFolderBox.Text, write output under the base directory, then start a process
' and enable the next buttons.
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class InstallerForm
    Inherits System.Windows.Forms.Form

#Region "handle dml/dql"

    ''' <summary>
    '''     handle dml/dql -- separating tables and views
    ''' </summary>
    Private Sub HandleDmlFiles(ByVal sender As Object, ByVal e As EventArgs)

        ' The name list is read with a bare path, not joined to the base directory as the output
        ' paths are, so a relative path resolves against the current working directory.
        Dim file_lines() As String = IO.File.ReadAllLines(StringTable.gu(1143027268))

        ' -- delete out files
        If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & StringTable.gu(1143027317)) Then
            ' The old output is deleted before matching, so when nothing matches, no stale file
            ' from an earlier run is left behind.
            System.IO.File.Delete(System.AppDomain.CurrentDomain.BaseDirectory & StringTable.gu(1143027317))
        End If

        Dim ii As Integer
        Dim regextext As String
        Dim matchtext As String
        Dim filetext As String

        Dim regoption As RegexOptions = RegexOptions.Singleline
        ' Singleline lets "." match newlines, so one match can span several lines of the scanned
        ' file.
        Dim reg As New Regex(StringTable.gu(1143027602), regoption)

        ' -- handle dml files
        matchtext = IO.File.ReadAllText(TargetFolderBox.Text _
                                            & StringTable.gu(1143027628))
        ' Despite its name, regextext here holds the output text, not a pattern. It starts with
        ' the same lookup string that seeds the key/sequence text in HandleTables.
        regextext = StringTable.gu(1143027678)

        '
        ' all regex matches in file
        '
        Dim matches As MatchCollection
        matches = reg.Matches(matchtext)

        ' With zero matches nothing is written, but the process below still starts and the buttons
        ' are still enabled.
        If matches.Count > 0 Then

            ' --- locate table or view name and add commited regextext ---
            For ii = 0 To file_lines.Count - 1
                ' Each list line is lowercased and wrapped in the same delimiter used in the
                ' lookup below, so the check is an exact, case-insensitive whole-line match. For
                ' example, "Orders" and a captured "ORDERS" both become
                ' delimiter+"orders"+delimiter. Surrounding spaces on a list line would stop the
                ' match.
                file_lines(ii) = StringTable.gu(1143027662) & file_lines(ii).ToLower & StringTable.gu(1143027662)
            Next

            Dim tablename As String
            Dim filepath As String

            For Each myMatch As Match In matches

                ' In this pattern, group 1 is the name and group 2 is the path segment for the
                ' table's file. HandleTables uses a different pattern with the groups reversed.
                tablename = myMatch.Groups(1).Value.ToLower

                ' -- is name in table list ?
                ' yes - its a table
                ' no - its a view

                If Array.IndexOf(file_lines, StringTable.gu(1143027662) & tablename & StringTable.gu(1143027662)) > -1 Then

                    ' One particular table name takes the else branch, where its file is rewritten
                    ' before its entry is added.
                    If Not tablename = StringTable.gu(1143027702) Then

                        regextext = regextext & StringTable.gu(1143027685) & tablename & StringTable.gu(1143027474) & TargetFolderBox.Text _
                                & StringTable.gu(1143027456) & myMatch.Groups(2).Value & StringTable.gu(1143027464)

                    Else

                        filepath = TargetFolderBox.Text & StringTable.gu(1143027456) & myMatch.Groups(2).Value & StringTable.gu(1143027532)
                        filetext = IO.File.ReadAllText(filepath)

                        ' String.Replace swaps every ordinal occurrence of the first string, not
                        ' just the first one.
                        filetext = filetext.Replace(StringTable.gu(1143027575), StringTable.gu(1143027553))

                        ' The rewritten text goes to a sibling path built from the same group-2
                        ' segment with a different suffix, so the source file stays unchanged.
                        filepath = TargetFolderBox.Text & StringTable.gu(1143027456) & myMatch.Groups(2).Value & StringTable.gu(1143027563)

                        If System.IO.File.Exists(filepath) Then
                            System.IO.File.Delete(filepath)
                        End If

                        System.IO.File.WriteAllText(filepath,
                                                    filetext)

                        ' This entry has the same shape as the ordinary one above but ends with a
                        ' different string.
                        regextext = regextext & StringTable.gu(1143027685) & tablename & StringTable.gu(1143027474) & TargetFolderBox.Text _
                                & StringTable.gu(1143027456) & myMatch.Groups(2).Value & StringTable.gu(1143026839)

                    End If

                Else

                    'view
                    Debug.WriteLine(StringTable.gu(1143026908) & myMatch.Groups(1).Value & StringTable.gu(1143026888) & myMatch.Groups(2).Value)

                End If

            Next

            ' The accumulated text is written in a single call, only after every match has been
            ' handled.
            System.IO.File.WriteAllText(System.AppDomain.CurrentDomain.BaseDirectory & StringTable.gu(1143027317),
                                        regextext)

        End If

        ' The process starts whether or not anything was matched or written.
        StartProcess(StringTable.gu(1143026930), String.Empty)

        '
        ' enable buttons
        '
        Step1Button.Enabled = True
        Step2Button.Enabled = True
        Step3Button.Enabled = True
        Step4Button.Enabled = True
        RunAllButton.Enabled = True

    End Sub

#End Region

#Region "handle table/view"

    ''' <summary>
    ''' handle table/view -- chars as (using) pk/seq columns (from) views extract
    ''' </summary>
    Private Sub HandleTables(ByVal sender As Object, ByVal e As EventArgs)

        ' The same name list as HandleDmlFiles, lowercased and delimited the same way below.
        Dim file_lines() As String = IO.File.ReadAllLines(StringTable.gu(1143027268))

        ' -- delete out files

        If System.IO.File.Exists(System.AppDomain.CurrentDomain.BaseDirectory & StringTable.gu(1143026729)) Then
            System.IO.File.Delete(System.AppDomain.CurrentDomain.BaseDirectory & StringTable.gu(1143026729))
        End If

        Dim ii As Integer

        Dim body As String ' statement body
        Dim regextext As String ' regex query text
        Dim matchtext As String ' statement text

        Dim matchstyle As RegexOptions
        ' Singleline is for patterns that span a whole statement. Multiline is used only where ^
        ' and $ must anchor at each line inside the body.
        matchstyle = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        Dim matchstyle2 As RegexOptions
        matchstyle2 = RegexOptions.IgnoreCase Or RegexOptions.Multiline

        Dim reg As New Regex(StringTable.gu(1143026760), matchstyle)
        ' Case-insensitive, like the key check below, which lowercases the body.
        Dim keyRegex As New Regex(StringTable.gu(1143027096), RegexOptions.IgnoreCase)

        matchtext = IO.File.ReadAllText(TargetFolderBox.Text _
                                        & StringTable.gu(1143027628))

        Dim text_create_table As String
        Dim text_with_pk_seq As String

        ' Table bodies build up in text_create_table from empty. The key/sequence text starts with
        ' the same seed as the DML output.
        text_create_table = String.Empty
        text_with_pk_seq = StringTable.gu(1143027678)

        ' -- handle tables
        '
        ' all regex matches in file
        '
        Dim matches As MatchCollection
        matches = reg.Matches(matchtext)

        If matches.Count > 0 Then

            Dim file_head As String

            ' --- locate table or view name and add commited regextext

            For ii = 0 To file_lines.Count - 1
                file_lines(ii) = StringTable.gu(1143027662) & file_lines(ii).ToLower & StringTable.gu(1143027662)
            Next

            Dim tablename As String ' table name

            Dim has_PK As Boolean

            Dim column_pk As String
            Dim keyMatch As Match

            For Each myMatch As Match In matches

                ' Here group 2 is the table name and group 1 is the statement body that gets
                ' rewritten.
                tablename = myMatch.Groups(2).Value.ToLower

                body = myMatch.Groups(1).Value

                ' These are reset for each match, so a key found in one table never carries over
                ' to the next.
                has_PK = False
                column_pk = String.Empty

                ' -- is name in table list ?
                ' yes - its a table
                ' no - its a view

                If Array.IndexOf(file_lines, StringTable.gu(1143027662) & tablename & StringTable.gu(1143027662)) > -1 Then

                    ' The body is lowercased only for this test. Later rewrites work on the
                    ' original casing, with IgnoreCase set.
                    If body.ToLower.Contains(StringTable.gu(1143027106)) Then

                        has_PK = True
                        ' The key column is captured before the key clause is stripped below.
                        ' Reversing these steps would leave nothing for keyRegex to find.
                        keyMatch = keyRegex.Match(body)

                        If keyMatch.Success Then
                            column_pk = keyMatch.Groups(1).Value
                        End If

                        regextext = StringTable.gu(1143027167)
                        body = Regex.Replace(body, regextext, String.Empty, matchstyle)
                        body = Regex.Replace(body, StringTable.gu(1143027169), StringTable.gu(1143026951), matchstyle)

                    End If

                    ' Per-table fixes. The name is already lowercase, and some tables share the
                    ' same pattern and replacement pair. Each If is separate, so a name hits only
                    ' its own fix.
                    If tablename = StringTable.gu(1143027035) Then
                        regextext = StringTable.gu(1143027018)
                        body = Regex.Replace(body, regextext, StringTable.gu(1143027071), matchstyle)
                    End If
                    If tablename = StringTable.gu(1143028206) Then
                        regextext = StringTable.gu(1143026322)
                        body = Regex.Replace(body, regextext, StringTable.gu(1143026312), matchstyle)
                    End If
                    If tablename = StringTable.gu(1143026364) Then
                        regextext = StringTable.gu(1143026342)
                        body = Regex.Replace(body, regextext, StringTable.gu(1143026395), matchstyle)
                    End If
                    If tablename = StringTable.gu(1143026382) Then
                        regextext = StringTable.gu(1143026342)
                        body = Regex.Replace(body, regextext, StringTable.gu(1143026395), matchstyle)
                    End If
                    If tablename = StringTable.gu(1143026402) Then
                        regextext = StringTable.gu(1143027018)
                        body = Regex.Replace(body, regextext, StringTable.gu(1143027071), matchstyle)
                    End If
                    If tablename = StringTable.gu(1143026206) Then
                        regextext = StringTable.gu(1143026226)
                        body = Regex.Replace(body, regextext, StringTable.gu(1143026260), matchstyle)
                    End If
                    If tablename = StringTable.gu(1143026247) Then
                        regextext = StringTable.gu(1143026293)
                        body = Regex.Replace(body, regextext, StringTable.gu(1143026260), matchstyle)
                    End If
                    If tablename = StringTable.gu(1143028210) Then
                        regextext = StringTable.gu(1143026282)
                        body = Regex.Replace(body, regextext, StringTable.gu(1143026590), matchstyle)
                    End If
                    If tablename = StringTable.gu(1143026609) Then
                        regextext = StringTable.gu(1143026600)
                        body = Regex.Replace(body, regextext, StringTable.gu(1143026653), matchstyle)
                    End If
                    If tablename = StringTable.gu(1143026672) Then
                        regextext = StringTable.gu(1143027018)
                        body = Regex.Replace(body, regextext, StringTable.gu(1143026668), matchstyle)
                    End If

                    ' These general rewrites apply to every table in a fixed order. Each step sees
                    ' the output of the one before, so reordering them can change the result.
                    regextext = StringTable.gu(1143026463)
                    body = Regex.Replace(body, regextext, StringTable.gu(1143026486), matchstyle)
                    body = body.Replace(StringTable.gu(1143027292), String.Empty)
                    regextext = StringTable.gu(1143026518)
                    ' These two use Multiline so that line anchors match at each line of the body.
                    body = Regex.Replace(body, regextext, StringTable.gu(1143026502), matchstyle2)
                    regextext = StringTable.gu(1143026549)
                    body = Regex.Replace(body, regextext, StringTable.gu(1143026537), matchstyle2)

                    ' The first and third replacements in this group produce the same text.
                    regextext = StringTable.gu(1143025819)
                    body = Regex.Replace(body, regextext, StringTable.gu(1143025805), matchstyle)
                    regextext = StringTable.gu(1143025831)
                    body = Regex.Replace(body, regextext, StringTable.gu(1143025879), matchstyle)
                    regextext = StringTable.gu(1143025862)
                    body = Regex.Replace(body, regextext, StringTable.gu(1143025805), matchstyle)

                    regextext = StringTable.gu(1143025909)
                    body = Regex.Replace(body, regextext, StringTable.gu(1143025694), matchstyle)

                    regextext = StringTable.gu(1143025748)
                    body = Regex.Replace(body, regextext, StringTable.gu(1143025761), matchstyle)

                    regextext = StringTable.gu(1143026107)
                    body = Regex.Replace(body, regextext, StringTable.gu(1143026137), matchstyle2)

                    regextext = StringTable.gu(1143026175)
                    body = Regex.Replace(body, regextext, StringTable.gu(1143025940), matchstyle)

                    regextext = StringTable.gu(1143025922)
                    body = Regex.Replace(body, regextext, String.Empty, matchstyle)

                    regextext = StringTable.gu(1143025979)
                    ' The table name is put into the body here, after all the other rewrites.
                    body = Regex.Replace(body, regextext, StringTable.gu(1143025964) & tablename & StringTable.gu(1143027908), matchstyle)

                    ' Each table adds its rewritten body, a separator, and then a trailer built
                    ' around its name.
                    text_create_table = text_create_table & body & StringTable.gu(1143026010)
                    text_create_table = text_create_table & StringTable.gu(1143025988) & tablename & StringTable.gu(1143026046)

                    If has_PK Then

                        ' The entry uses the table name and the key column (the column twice). It
                        ' is added only for bodies that passed the key test above.
                        text_with_pk_seq = text_with_pk_seq & StringTable.gu(1143025310) & tablename.ToLower & StringTable.gu(1143025332) _
                                    & column_pk.ToLower & StringTable.gu(1143025340) & column_pk.ToLower _
                                    & StringTable.gu(1143025366) & tablename.ToLower & StringTable.gu(1143025348)

                    End If

                Else

                    'view
                    Debug.WriteLine(StringTable.gu(1143026908) & tablename & StringTable.gu(1143027908))

                End If

            Next

            ' add content
            file_head = IO.File.ReadAllText(System.AppDomain.CurrentDomain.BaseDirectory & StringTable.gu(1143025392))
            ' The header file is read only when there were matches. If none of them was a table,
            ' the output holds just the header, and the key/sequence file holds just its seed.
            IO.File.WriteAllText(System.AppDomain.CurrentDomain.BaseDirectory & StringTable.gu(1143026729),
                        file_head & text_create_table)
            IO.File.WriteAllText(System.AppDomain.CurrentDomain.BaseDirectory & StringTable.gu(1143025171),
                        text_with_pk_seq)

        End If

        ' This runs even with zero matches. Only then do the next two buttons become usable.
        StartProcess(StringTable.gu(1143025203), String.Empty)
        PrepareButton.Enabled = True
        DefaultFlowButton.Enabled = True

    End Sub

#End Region

End Class
