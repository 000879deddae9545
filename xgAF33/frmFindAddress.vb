Imports valdeRio.AFFunctions
Imports OleDb
Imports System.IO

Public Class frmFindAddress

    Private zoomScale As Single

    Private dtMatches As DataTable

    Private Const TOPIC As String = "MapInfo|XG_ADD.MBX"

    Private Sub frmFindAddress_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'trap error
        Try

            If gvCalledBy = "Access" Then
                ' tell Access to tidy up
                retVal = "End"

                'waits for response from calling application
                While retVal <> ""
                    Application.DoEvents()
                End While
            End If

        Catch ex As Exception
            'SEND TO ERROR LOG 
            XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "Form_Unload", Me.Name)
        End Try
    End Sub

    Private Sub frmFindAddress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'trap error
        Try

            'set the height of the form 
            AdjustHeight(2)

            'reset the text on the form - in case it's been changed by an external call
            Me.Text = "Find Address/Street"

        Catch ex As Exception
            'SEND TO ERROR LOG 
            XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "Form_Load", Me.Name)
        End Try
    End Sub

    Private Sub frmFindAddress_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        lstDBResults.Width = Me.Width - 40
        lstDBResults.Height = Me.Height - 180
        picStartImage.Width = Me.Width - 40
        picStartImage.Height = Me.Height - 180

        btnAddressMode.Left = Me.Width - 52
        btnStreetMode.Left = Me.Width - 52

        'reposition the search button
        cmdSearch.Left = Me.Width - 80
        txtCriteria.Width = cmdSearch.Left - txtCriteria.Left - 4
    End Sub

    Private Sub btnAddressMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddressMode.Click
        mnuDisplayStreets.PerformClick()
    End Sub

    Private Sub btnStreetMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStreetMode.Click
        mnuDisplayStreets.PerformClick()
    End Sub

    Private Sub cboDataType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDataType.SelectedIndexChanged
        ChangeInterface(cboDataType.Text)
        SearchType_Label.Text = GetCaption(cboDataType.Text, gvStreetOnly)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        'trap error
        Try
            ' if we've been called from an external application...
            If gvCalledBy <> "" And gvCalledBy <> "Access" Then
                Dim intRetCode As Integer
                ' Connect to the Calling application
                If gvCalledBy.ToUpper = "ARCMAP" Then
                    'tell ArcMap to remove the pin
                    myDDEClient = New NDde.Client.DdeClient("ArcMap", "System")

                    intRetCode = myDDEClient.TryConnect
                    If intRetCode = 0 Then
                        myDDEClient.Execute("No", 2000)
                        myDDEClient.Disconnect()
                    End If

                Else
                    If Not ddeCmd Is Nothing Then
                        myDDEClient = New NDde.Client.DdeClient("MapInfo", "XG_ADD.MBX")

                        intRetCode = myDDEClient.TryConnect
                        If intRetCode = 0 Then
                            'send the recordID back to mapinfo
                            ' Transfer Data set by Address Selected to MapInfo variable "Ans"
                            myDDEClient.Poke("Ans", ddeCmd, 2000)
                            myDDEClient.Execute("No", 2000)
                            myDDEClient.Disconnect()

                            'force focus to calling application
                            AppActivate(gvCalledBy)
                        End If
                    End If
                End If
            End If

            'unload the search form
            Me.Close()
        Catch ex As Exception
            'SEND TO ERROR LOG 
            XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "cmdClose_Click", Me.Name)
            Me.Close()
        End Try
    End Sub

    Private Sub cmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearch.Click
        Dim KeyAndStatus As String
        Dim AllFieldsText As String
        Dim dtResults As New DataTable

        Dim SearchString As String
        Dim i, j, j1, Ind As Integer
        Dim intRes As Long
        Dim HitCount As Long
        Dim StreetNameWord, StreetQry, StreetQryAnd As String

        Dim IndexWord(5), SearchWords(5), SearchSigns(5) As String
        Dim ComparisonSign(5) As String
        Dim NumHits(5) As Long

        If txtCriteria.Text.Trim = "" Then
            MessageBox.Show("You must enter at least part of an address !", "Address Finder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        'get the search string and the no of words
        Dim NumWords As Integer
        Dim SearchText As Object

        'remove the picStartImage
        If Not lstDBResults.Visible Then
            If picStartImage.Visible = True Then
                picStartImage.Visible = False
            End If
            lstDBResults.Visible = True
        End If

        intMatches = 0

        SearchText = txtCriteria.Text.Trim
        'if not All Datatypes then add a wild card to the datatype
        If cboDataType.Text.Trim <> "ALL DATATYPES" Then
            SearchText = SearchText & " " & cboDataType.Text.Trim
        End If

        'replace any commas in the string by spaces, and remove * and replace by %
        SearchText = SearchText.Replace(",", " ")
        SearchText = SearchText.Replace("*", "%")
        'remove double quotes - they would end the text values in the query
        SearchText = SearchText.Replace("""", "")

        'remove double spaces
        While countOccurrence(SearchText, "  ") <> 0
            SearchText = SearchText.Replace("  ", " ")
        End While

        'get out of here if the string is empty
        If SearchText = "" Then
            MessageBox.Show("You must enter at least part of an address !", "Address Finder", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        'count the words in the search string
        NumWords = countOccurrence(SearchText, " ") + 1

        SearchString = SearchText
        'rebuild the search string with any repeated words removed
        SearchText = ""
        For i = 1 To NumWords
            If (" " & SearchText & " ").IndexOf(" " & Extract(SearchString, " ", i) & " ") = -1 Then
                If SearchText = "" Then
                    SearchText = Extract(SearchString, " ", i)
                Else
                    SearchText = SearchText & " " & Extract(SearchString, " ", i)
                End If
            End If
        Next

        'display the modified search string
        If gvDebug Then MessageBox.Show(SearchText, "Search string after tidying")

        'recount the words in the search string
        NumWords = countOccurrence(SearchText, " ") + 1

        'only process a max of 5 words
        If NumWords > 5 Then
            MessageBox.Show("Only the first 5 words you entered will be used.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            'use the first 5 words in the search
            NumWords = 5
        End If

        Me.UseWaitCursor = True
        Application.DoEvents()

        'separate out the individual words from the array
        StreetQry = ""
        Ind = 0
        j = 0
        ' The first search word kept for the Like conditions leads the query through the index.
        j1 = 1
        HitCount = 999999
        'search each word
        For i = 1 To NumWords
            SearchString = Extract(SearchText, " ", i)

            'find how many times the search value occurs in the indexes (don't discard of wildcard)
            intRes = countHits(SearchString)

            'if the search word has no hits then no records will be found
            If intRes = 0 Then
                'no records match the search criteria  - tell the user and exit
                MessageBox.Show("No records match the search criteria - please try again", "Not Found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                statusMatches.Text = "No Matches"
                mnuSaveAs.Enabled = False
                GoTo exit_sub
            End If

            If intRes < gvMinHits Then
                'hit count less than minimum value so add the search string to the query
                Ind = Ind + 1
                IndexWord(Ind) = SearchString
                'if last character is a wildcard then change the comparison sign
                If SearchString.Substring(SearchString.Length - 1, 1) = "%" Then
                    ComparisonSign(Ind) = "Like"
                Else
                    ComparisonSign(Ind) = "="
                End If

                NumHits(Ind) = intRes

            ElseIf j > 0 And gvStreetTypeList.IndexOf("#" & SearchString.ToUpper & "#") <> -1 Then

                StreetNameWord = Extract(SearchText, " ", i - 1)
                If StreetNameWord.Substring(StreetNameWord.Length - 1, 1) = "%" Then
                    StreetNameWord = " Like """ & StreetNameWord
                Else
                    StreetNameWord = " = """ & StreetNameWord
                End If
                StreetQry = " (AddressPoint.StreetNameInd" & StreetNameWord & _
                      """) AND (AddressPoint.StreetTypeInd=""" & SearchString & """) "

                If Extract(SearchText, " ", i - 1) = SearchWords(j) Then
                    SearchWords(j) = ""
                    j = j - 1
                Else
                    'if both the street name  and the street type are in the index, but on different records then
                    ' then use the street type to replace the existing string
                    'reset the Index Word back to Nothing - only a single word can match the input search string
                    IndexWord(Ind) = ""
                    Ind = Ind - 1
                End If

            Else
                'retain the index but put the search string into the array
                j = j + 1
                SearchWords(j) = SearchString
                If SearchString.Substring(SearchString.Length - 1, 1) = "%" Then
                    SearchSigns(j) = "Like"
                Else
                    SearchSigns(j) = "="
                End If

            End If
        Next

        'build the combined field expression used in the Like conditions
        AllFieldsText = """ "" & [Datatype] & "" "" & [Department] & "" "" & [POBoxNum] & "" "" & [Organisation] & "" "" & [HouseNumber] & "" "" & [SubBuilding] & "" "" & [buildingName] & "" "" & [Street] & "" "" & " _
              & "[DependentThoroughfare] & "" "" & [PostTown] & "" "" & [DependentLocality] & "" "" & [DoubleDependentLocality] & "" "" & [CountyName] & "" "" & [PostCode] & "" """

        KeyAndStatus = "AddressPoint.[Key], IIf(AddressPoint.NLPGStatus <> " & Convert.ToChar(34) & Convert.ToChar(34) & "," & Convert.ToChar(34) & "[" & Convert.ToChar(34) & " & AddressPoint.NLPGStatus & " & Convert.ToChar(34) & "]  " & Convert.ToChar(34) & ",) & "

        ' put the remaining search words into the query
        Dim StrLike As String
        StrLike = ""
        For i = 1 To j
            StrLike = StrLike & " AND (" & AllFieldsText & " Like ""% " & SearchWords(i) & " %"" ) "
        Next

        If StreetQry = "" Then
            StreetQryAnd = ""
        Else
            StreetQryAnd = " AND " & StreetQry
        End If

        If gvDebug Then
            MessageBox.Show("Number of hits less than " & gvMinHits.ToString & " = " & Ind, "Number of Index hits")
            For i = 1 To Ind
                MessageBox.Show(IndexWord(i) & " = " & NumHits(i) & " hits", "Index " & i)
            Next
            MessageBox.Show(StreetQry, "StreetQry")
            MessageBox.Show(StrLike, "LikeStr")
        End If

        'set the data type filter
        Dim TypeFilter As String
        TypeFilter = ""
        If cboDataType.Text.Trim.ToUpper = "ADDRESS" Then
            ' If only Address then only process records with End_Easting + End_Northing fields
            If mnuDisplayStreets.Checked Then
                TypeFilter = " AddressPoint.End_Easting is not null AND "
            End If
        End If

        If cboDataType.Text.Trim = "" Or cboDataType.Text.Trim = "ALL DATATYPES" Then
            Select Case Ind
                Case 0
                    'more than the minimum number of hits?
                    If HitCount > gvMinHits Then
                        'check the 'street' search value hasn't been used
                        If StreetQry = "" Then
                            If MessageBox.Show("This query may take a while - can you be more specific?", "Continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                GoTo exit_sub
                            End If
                        End If

                        If StrLike = "" Then
                            Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.AllFields as XDisplay FROM AddressPoint WHERE (" _
                                    & TypeFilter & StreetQry & ") ORDER BY AddressPoint.AllFields;"
                        Else
                            If StreetQry = "" Then
                                If SearchWords(j1) > "" Then
                                    'and use the first one as the primary key
                                    Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.AllFields as XDisplay FROM AddressPointLUT INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] WHERE (" _
                                        & TypeFilter & " (AddressPointLUT.Text " & SearchSigns(j1) & " """ & SearchWords(j1) & """) " & StrLike & ") ORDER BY AddressPoint.AllFields;"
                                Else
                                    'if no street name then just use the rest of the string
                                    Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.AllFields as XDisplay FROM AddressPointLUT INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] WHERE  (" _
                                        & TypeFilter & StrLike.Substring(4, StrLike.Length - 4) & ") ORDER BY AddressPoint.AllFields;"
                                End If
                            Else
                                Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.AllFields as XDisplay FROM AddressPoint WHERE (" _
                                    & TypeFilter & StreetQry & StrLike & ") ORDER BY AddressPoint.AllFields;"
                            End If
                        End If
                    Else
                        'few enough hits so only one word is indexed - use this to get the match
                        If SearchWords(j1) > "" Then
                            'and use the first one as the primary key
                            Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.AllFields as XDisplay FROM AddressPointLUT INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] WHERE (" _
                                & TypeFilter & " ((AddressPointLUT.Text = """ & SearchWords(j1) & """)) " & StrLike & ") ORDER BY AddressPoint.Display;"
                        Else
                            'if no street name then just use the rest of the string
                            Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.AllFields as XDisplay FROM AddressPointLUT INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] WHERE  (" _
                                & TypeFilter & StrLike.Substring(4, StrLike.Length - 4) & ") ORDER BY AddressPoint.Display;"
                        End If
                    End If
                Case 1
                    'only one hit so roll the single value against all the like values
                    Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.AllFields as XDisplay FROM AddressPointLUT INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] WHERE (" _
                          & TypeFilter & " ((AddressPointLUT.Text " & ComparisonSign(1) & " """ & IndexWord(1) & """)) " & StrLike & StreetQryAnd & ") ORDER BY AddressPoint.AllFields;"
                Case 2
                    Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.AllFields as XDisplay FROM (AddressPointLUT INNER JOIN AddressPointLUT AS AddressPointLUT_1 ON AddressPointLUT.[Key] = AddressPointLUT_1.[Key]) INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] Where (" _
                         & TypeFilter & " ((AddressPointLUT.Text " & ComparisonSign(1) & " """ & IndexWord(1) & """) And (AddressPointLUT_1.Text " & ComparisonSign(2) & " """ & IndexWord(2) & """))  " & StrLike & StreetQryAnd & ") ORDER BY AddressPoint.AllFields;"
                Case 3
                    Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.AllFields as XDisplay FROM ((AddressPointLUT INNER JOIN AddressPointLUT AS AddressPointLUT_1 ON AddressPointLUT.[Key] = AddressPointLUT_1.[Key]) INNER JOIN AddressPointLUT AS AddressPointLUT_2 ON AddressPointLUT_1.[Key] = AddressPointLUT_2.[Key]) INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] WHERE (" _
                          & TypeFilter & " ((AddressPointLUT.Text " & ComparisonSign(1) & " """ & IndexWord(1) & """) AND (AddressPointLUT_1.Text " & ComparisonSign(2) & " """ & IndexWord(2) & """) AND (AddressPointLUT_2.Text " & ComparisonSign(3) & " """ & IndexWord(3) & """))  " & StrLike & StreetQryAnd & ") order by AddressPoint.AllFields;"
                Case 4
                    Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.AllFields as XDisplay FROM AddressPointLUT AS AddressPointLUT_3 INNER JOIN (((AddressPointLUT INNER JOIN AddressPointLUT AS AddressPointLUT_1 ON AddressPointLUT.[Key] = AddressPointLUT_1.[Key]) INNER JOIN AddressPointLUT AS AddressPointLUT_2 ON AddressPointLUT_1.[Key] = AddressPointLUT_2.[Key]) INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key]) ON AddressPointLUT_3.[Key] = AddressPointLUT_2.[Key] WHERE (" _
                         & TypeFilter & " ((AddressPointLUT.Text " & ComparisonSign(1) & " """ & IndexWord(1) & """) AND (AddressPointLUT_1.Text " & ComparisonSign(2) & " """ & IndexWord(2) & """) AND (AddressPointLUT_2.Text " & ComparisonSign(3) & " """ & IndexWord(3) & """) AND (AddressPointLUT_3.Text " & ComparisonSign(4) & " """ & IndexWord(4) & """))  " & StrLike & StreetQryAnd & ") order by AddressPoint.AllFields;"
                Case 5
                    Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.AllFields as XDisplay FROM AddressPointLUT AS AddressPointLUT_4 INNER JOIN (AddressPointLUT AS AddressPointLUT_3 INNER JOIN (((AddressPointLUT INNER JOIN AddressPointLUT AS AddressPointLUT_1 ON AddressPointLUT.[Key] = AddressPointLUT_1.[Key]) INNER JOIN AddressPointLUT AS AddressPointLUT_2 ON AddressPointLUT_1.[Key] = AddressPointLUT_2.[Key]) INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key]) ON AddressPointLUT_3.[Key] = AddressPointLUT_2.[Key]) ON AddressPointLUT_4.[Key] = AddressPointLUT_3.[Key] Where (" _
                          & TypeFilter & " ((AddressPointLUT.Text " & ComparisonSign(1) & " """ & IndexWord(1) & """) And (AddressPointLUT_1.Text " & ComparisonSign(2) & " """ & IndexWord(2) & """) And (AddressPointLUT_2.Text " & ComparisonSign(3) & " """ & IndexWord(3) & """) And (AddressPointLUT_3.Text " & ComparisonSign(4) & " """ & IndexWord(4) & """) And (AddressPointLUT_4.Text " & ComparisonSign(5) & " """ & IndexWord(5) & """))  " & StrLike & StreetQryAnd & ") ORDER BY AddressPoint.AllFields;"

                Case Else
                    GoTo connect_block
            End Select
        Else
            'only process the data type selected from the combo box
            Select Case Ind
                Case 0 'more than the minimum number of hits?
                    If HitCount > gvMinHits Then
                        'check the 'street' search value hasn't been used
                        If StreetQry = "" Then
                            If MessageBox.Show("This query may take a while - can you be more specific?", "Continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                GoTo exit_sub
                            End If
                        End If

                        If StrLike = "" Then
                            Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.Display as XDisplay FROM AddressPoint WHERE (" _
                                & TypeFilter & StreetQry & ") ORDER BY AddressPoint.Display;"
                        ElseIf StreetQry = "" Then
                            If SearchWords(j1) > "" Then
                                'and use the first one as the primary key
                                Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.Display As XDisplay FROM AddressPointLUT INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] WHERE (" _
                                    & TypeFilter & " (AddressPointLUT.Text " & SearchSigns(j1) & " """ & SearchWords(j1) & """) " & StrLike & ") ORDER BY AddressPoint.Display;"
                            Else
                                'if no street name then just use the rest of the string
                                Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.Display As XDisplay FROM AddressPointLUT INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] WHERE  (" _
                                    & TypeFilter & StrLike.Substring(4, StrLike.Length - 4) & ") ORDER BY AddressPoint.Display;"
                            End If
                        Else
                            Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.Display As XDisplay FROM AddressPoint WHERE (" _
                                & TypeFilter & StreetQry & StrLike & ") ORDER BY AddressPoint.Display;"
                        End If
                    Else
                        'few enough hits so only one word is indexed - use this to get the match
                        If SearchWords(j1) > "" Then
                            'and use the first one as the primary key
                            Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.Display As XDisplay FROM AddressPointLUT INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] WHERE (" _
                                & TypeFilter & " ((AddressPointLUT.Text = """ & SearchWords(j1) & """)) " & StrLike & ") ORDER BY AddressPoint.Display;"
                        Else
                            'if no street name then just use the rest of the string
                            Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.Display As XDisplay FROM AddressPointLUT INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] WHERE  (" _
                                & TypeFilter & StrLike.Substring(4, StrLike.Length - 4) & ") ORDER BY AddressPoint.Display;"
                        End If
                    End If
                Case 1
                    'only one hit so roll the single value against all the like values
                    Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.Display As XDisplay FROM AddressPointLUT INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] WHERE (" _
                          & TypeFilter & " ((AddressPointLUT.Text " & ComparisonSign(1) & " """ & IndexWord(1) & """)) " & StrLike & StreetQryAnd & ") ORDER BY AddressPoint.Display;"
                Case 2
                    Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.Display As XDisplay FROM (AddressPointLUT INNER JOIN AddressPointLUT AS AddressPointLUT_1 ON AddressPointLUT.[Key] = AddressPointLUT_1.[Key]) INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] Where (" _
                         & TypeFilter & " ((AddressPointLUT.Text " & ComparisonSign(1) & " """ & IndexWord(1) & """) And (AddressPointLUT_1.Text " & ComparisonSign(2) & " """ & IndexWord(2) & """))  " & StrLike & StreetQryAnd & ") ORDER BY AddressPoint.Display;"
                Case 3
                    Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.Display As XDisplay FROM ((AddressPointLUT INNER JOIN AddressPointLUT AS AddressPointLUT_1 ON AddressPointLUT.[Key] = AddressPointLUT_1.[Key]) INNER JOIN AddressPointLUT AS AddressPointLUT_2 ON AddressPointLUT_1.[Key] = AddressPointLUT_2.[Key]) INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key] WHERE (" _
                          & TypeFilter & " ((AddressPointLUT.Text " & ComparisonSign(1) & " """ & IndexWord(1) & """) AND (AddressPointLUT_1.Text " & ComparisonSign(2) & " """ & IndexWord(2) & """) AND (AddressPointLUT_2.Text " & ComparisonSign(3) & " """ & IndexWord(3) & """))  " & StrLike & StreetQryAnd & ") order by Display;"
                Case 4
                    Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.Display As XDisplay FROM AddressPointLUT AS AddressPointLUT_3 INNER JOIN (((AddressPointLUT INNER JOIN AddressPointLUT AS AddressPointLUT_1 ON AddressPointLUT.[Key] = AddressPointLUT_1.[Key]) INNER JOIN AddressPointLUT AS AddressPointLUT_2 ON AddressPointLUT_1.[Key] = AddressPointLUT_2.[Key]) INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key]) ON AddressPointLUT_3.[Key] = AddressPointLUT_2.[Key] WHERE (" _
                         & TypeFilter & " ((AddressPointLUT.Text " & ComparisonSign(1) & " """ & IndexWord(1) & """) AND (AddressPointLUT_1.Text " & ComparisonSign(2) & " """ & IndexWord(2) & """) AND (AddressPointLUT_2.Text " & ComparisonSign(3) & " """ & IndexWord(3) & """) AND (AddressPointLUT_3.Text " & ComparisonSign(4) & " """ & IndexWord(4) & """))  " & StrLike & StreetQryAnd & ") order by Display;"
                Case 5
                    Qry = "SELECT DISTINCTROW " & KeyAndStatus & "AddressPoint.Display As XDisplay FROM AddressPointLUT AS AddressPointLUT_4 INNER JOIN (AddressPointLUT AS AddressPointLUT_3 INNER JOIN (((AddressPointLUT INNER JOIN AddressPointLUT AS AddressPointLUT_1 ON AddressPointLUT.[Key] = AddressPointLUT_1.[Key]) INNER JOIN AddressPointLUT AS AddressPointLUT_2 ON AddressPointLUT_1.[Key] = AddressPointLUT_2.[Key]) INNER JOIN AddressPoint ON AddressPointLUT.[Key] = AddressPoint.[Key]) ON AddressPointLUT_3.[Key] = AddressPointLUT_2.[Key]) ON AddressPointLUT_4.[Key] = AddressPointLUT_3.[Key] Where (" _
                          & TypeFilter & " ((AddressPointLUT.Text " & ComparisonSign(1) & " """ & IndexWord(1) & """) And (AddressPointLUT_1.Text " & ComparisonSign(2) & " """ & IndexWord(2) & """) And (AddressPointLUT_2.Text " & ComparisonSign(3) & " """ & IndexWord(3) & """) And (AddressPointLUT_3.Text " & ComparisonSign(4) & " """ & IndexWord(4) & """) And (AddressPointLUT_4.Text " & ComparisonSign(5) & " """ & IndexWord(5) & """))  " & StrLike & StreetQryAnd & ") ORDER BY AddressPoint.Display;"
                Case Else
                    GoTo connect_block
            End Select
        End If

connect_block:
        If gvDebug Then MessageBox.Show(Qry, "SQL Query")

        Dim cmd As New OleDbCommand(Qry, dbCon)

        Try
            dbCon.Open()
            Dim rdr As OleDbDataReader
            rdr = cmd.ExecuteReader
            If Not rdr.HasRows Then
                MessageBox.Show("No records were found matching the search criteria.  Please try again", "Not Found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                statusMatches.Text = "No Matches"
                mnuSaveAs.Enabled = False

            Else
                dtResults.Load(rdr)

                intMatches = dtResults.Rows.Count

                'if there are lots of records then tell the user and exit
                If intMatches > gvMaxHits Then
                    MessageBox.Show("The number of records found (" & intMatches & ") exceeds the Record Display Limit (" & gvMaxHits.ToString.Trim & ") - please enter a more precise search string or increase the Record Display Limit", "Too Many Records", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else

                    'put the result in the DbList
                    statusMatches.Text = "Matches =" & intMatches
                    mnuSaveAs.Enabled = True

                    'adjust the form height to allow for all the data to be displayed
                    AdjustHeight(intMatches)

                    dtMatches = dtResults.Copy
                    lstDBResults.DataSource = dtMatches
                    lstDBResults.DisplayMember = "XDisplay"
                    lstDBResults.ValueMember = "Key"
                    Me.lstDBResults.Refresh()
                    lstDBResults.Focus()
                End If
            End If
            rdr.Close()
            dbCon.Close()


        Catch ex As Exception
            If dbCon.State = ConnectionState.Open Then dbCon.Close()
            MessageBox.Show("No records were found matching the search criteria.  Please try again." _
                            & Convert.ToChar(13) & Convert.ToChar(10) & Convert.ToChar(13) & Convert.ToChar(10) _
                            & ex.Message, "Invalid Query", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            statusMatches.Text = "No Matches"
            mnuSaveAs.Enabled = False
            XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "cmdSearch_Click", Me.Name)
        End Try

exit_sub:
        Me.UseWaitCursor = False
        SendKeys.Send("{DOWN}")

    End Sub

    Private Sub lstDBResults_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDBResults.Click
        'note that the street zoomScale MUST be greater than 0
        Dim dtSelected As New DataTable
        Dim drowAddress As DataRow
        Dim strSQL As String = "Select OSAPR,AllFields,Start_Easting,Start_Northing,End_Easting,End_Northing From AddressPoint Where [Key] = ?"
        Dim cmd As New OleDbCommand(strSQL, dbCon)
        cmd.Parameters.AddWithValue("Key", lstDBResults.SelectedValue)
        Try
            dbCon.Open()
            Dim rdr As OleDbDataReader
            rdr = cmd.ExecuteReader
            If rdr.HasRows Then
                dtSelected.Load(rdr)
                drowAddress = dtSelected.Rows(0)

                If Convert.IsDBNull(drowAddress("End_Easting")) Then
                    'use default zoom scale
                    Me.zoomScale = intZoomScale
                Else
                    If drowAddress("End_Easting") > 0 Then
                        If Math.Abs(drowAddress("End_Easting") - drowAddress("Start_Easting")) > Math.Abs(drowAddress("End_Northing") - drowAddress("Start_Northing")) Then
                            Me.zoomScale = Math.Round((Math.Abs(drowAddress("End_Easting") - drowAddress("Start_Easting")) * 1.25), 0)
                        Else
                            Me.zoomScale = Math.Round((Math.Abs(drowAddress("End_Northing") - drowAddress("Start_Northing")) * 1.25), 0)
                        End If

                        'if the zoom value < minimum then use the minimum value
                        If zoomScale < intZoomScale Then
                            zoomScale = intZoomScale
                        End If
                    Else
                        'use default zoom scale
                        Me.zoomScale = intZoomScale
                    End If
                End If

                'put the zoom scale into the status bar 
                statusZoom.ForeColor = SystemColors.ControlText
                statusZoom.Text = "Win.Width = " & Me.zoomScale.ToString.Trim & " m"

                dtSelected.Reset()
            End If

            rdr.Close()
            dbCon.Close()

        Catch ex As Exception
            If dbCon.State = ConnectionState.Open Then dbCon.Close()
            XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "DBList_Click", Me.Name)
        End Try

    End Sub

    Private Sub lstDBResults_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDBResults.DoubleClick
        'transfer the data back to the application
        'trap error
        Try
            AddressSelected()
        Catch ex As Exception
            'SEND TO ERROR LOG 
            XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "DBList_DblClick", Me.Name)
        End Try

    End Sub

    Private Sub lstDBResults_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstDBResults.KeyUp
        'trap error
        Try
            If e.KeyCode = Keys.Enter Then
                AddressSelected()
            End If
        Catch ex As Exception
            'SEND TO ERROR LOG 
            XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "DBList_KeyUp", Me.Name)
        End Try

    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        'display the about form
        Dim frmAb As New frmAbout
        frmAb.ShowDialog()
    End Sub

    Private Sub mnuDisplayStreets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDisplayStreets.Click
        If mnuDisplayStreets.Checked Then
            mnuDisplayStreets.Checked = False
            SearchType_Label.Text = "Search ALL ADDRESS records"
            PostcodeFormat_Label.Visible = True
            StreetSearchInfo_Label.Visible = False
            btnAddressMode.Visible = True
            btnStreetMode.Visible = False
        Else
            mnuDisplayStreets.Checked = True
            SearchType_Label.Text = "Search ONLY STREETS records"
            PostcodeFormat_Label.Visible = False
            StreetSearchInfo_Label.Visible = True
            btnAddressMode.Visible = False
            btnStreetMode.Visible = True
        End If
        SearchType_Label.Refresh()

        'just click the Search button
        If txtCriteria.Text.Trim <> "" Then
            cmdSearch.PerformClick()
        End If
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        'exit the application
        cmdClose.PerformClick()
    End Sub

    Private Sub mnuHintsTips_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHintsTips.Click
        'trap error
        Try
            'read the hint text and display it in the hints form

            Dim dtHints As DataTable
            'hint form is id 1
            dtHints = Read_Help_File(1)

            Dim dlgHint As New dlgHints(dtHints)
            dlgHint.ShowDialog()

        Catch ex As Exception
            'SEND TO ERROR LOG 
            XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "mnuHintstips_Click", Me.Name)
        End Try
    End Sub

    Private Sub mnuMarkLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMarkLocation.Click
        If mnuMarkLocation.Checked Then
            mnuMarkLocation.Checked = False
        Else
            mnuMarkLocation.Checked = True
        End If
    End Sub

    Private Sub mnuSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveAs.Click
        Dim dtSave As New DataTable
        Dim OutString(19), OutRec(19) As String

        If intMatches > 0 Then
            If Me.dlgSave.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If dlgSave.FileName <> "" Then
                    Dim intPos As Integer
                    intPos = dlgSave.FileName.LastIndexOf(".")
                    Dim file As String
                    If intPos <> -1 Then
                        file = dlgSave.FileName.Substring(0, intPos)
                    Else
                        file = dlgSave.FileName
                    End If
                    file = file & ".txt"

                    Dim SaveQry As String
                    SaveQry = "SELECT OSAPR, AddressPoint.Key, Department, POBoxNum, Organisation, HouseNumber, SubBuilding, BuildingName, Street, "
                    SaveQry = SaveQry & "DependentThoroughfare, PostTown, DependentLocality, DoubleDependentLocality, CountyName, PostCode, "
                    SaveQry = SaveQry & "Easting, Northing, AddressPO, NLPGStatus, AllFields " & Qry.Substring(Qry.IndexOf("FROM"))

                    Dim cmd As New OleDbCommand(SaveQry, dbCon)
                    Dim dRow As DataRow
                    Dim writer As StreamWriter
                    Dim i As Integer


                    Try
                        dbCon.Open()

                        Dim rdr As OleDbDataReader
                        rdr = cmd.ExecuteReader

                        If rdr.HasRows Then
                            writer = New StreamWriter(file)
                            'write the headings
                            OutString(0) = "OSAPR"
                            OutString(1) = "Key"
                            OutString(2) = "Department"
                            OutString(3) = "POBoxNum"
                            OutString(4) = "Organisation"
                            OutString(5) = "HouseNumber"
                            OutString(6) = "SubBuilding"
                            OutString(7) = "BuildingName"
                            OutString(8) = "Street"
                            OutString(9) = "DependentThoroughfare"
                            OutString(10) = "PostTown"
                            OutString(11) = "DependentLocality"
                            OutString(12) = "DoubleDependentLocality"
                            OutString(13) = "CountyName"
                            OutString(14) = "PostCode"
                            OutString(15) = "Easting"
                            OutString(16) = "Northing"
                            OutString(17) = "AddressPO"
                            OutString(18) = "NLPGStatus"
                            OutString(19) = "AllFields"

                            writer.WriteLine(String.Join(Convert.ToChar(9), OutString))
                            'load the datatable
                            dtSave.Load(rdr)

                            'read the records from the table and save them in the text file
                            For Each dRow In dtSave.Rows
                                For i = 0 To dtSave.Columns.Count - 1
                                    If Convert.IsDBNull(dRow(i)) Then
                                        OutRec(i) = " "
                                    Else
                                        OutRec(i) = dRow(i).ToString
                                    End If
                                Next
                                writer.WriteLine(String.Join(Convert.ToChar(9), OutRec))
                            Next

                            writer.Flush()
                            writer.Close()

                            dtSave.Reset()
                        End If
                        rdr.Close()
                        dbCon.Close()

                    Catch ex As Exception
                        If dbCon.State = ConnectionState.Open Then dbCon.Close()
                        If writer IsNot Nothing Then writer.Close()
                        XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "mnuSaveAs_Click", Me.Name)
                    End Try

                End If
            End If
        End If
    End Sub

    Private Sub mnuSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSettings.Click
        'display the settings form
        Dim frmSet As New frmSetupInformation
        frmSet.ShowDialog()
    End Sub

    Private Sub txtCriteria_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCriteria.KeyUp
        'if Enter/CR press then execute command
        If e.KeyCode = Keys.Enter Then
            'Search function performed
            cmdSearch.Focus()
            cmdSearch.PerformClick()
        End If
    End Sub

    Public Sub AddressSelected()
        If gvDebug Then MessageBox.Show("AddressSelected: CalledBy: " & gvCalledBy & _
                                        " :Record ID: " & _
                                        lstDBResults.SelectedValue)

        Dim cmd As OleDbCommand
        Dim xMap, yMap As Long
        Dim intRetCode As Integer
        Dim rdr As OleDbDataReader
        Dim MarkFlag As Integer

        Try
            dbCon.Open()

            If gvCalledBy = "" Then
                'no calling application

                ' Get the Address
                cmd = New OleDbCommand("Select OSAPR,AllFields From AddressPoint" & _
                   " Where [Key] = ?", dbCon)
                cmd.Parameters.AddWithValue("Key", lstDBResults.SelectedValue)
                rdr = cmd.ExecuteReader

                ' Check that the record can be found
                If rdr.HasRows Then

                    ' Clear the Clipboard (and place text there as well)
                    Clipboard.Clear()
                    rdr.Read()
                    Clipboard.SetText(rdr("AllFields"))

                    MessageBox.Show("The following address has been placed on the clipboard: " & Convert.ToChar(13) _
                                    & Convert.ToChar(10) & Convert.ToChar(13) & Convert.ToChar(10) & rdr("OSAPR") _
                                    & Convert.ToChar(13) & Convert.ToChar(10) & Convert.ToChar(13) & Convert.ToChar(10) _
                                    & rdr("AllFields"), "Address Finder " & My.Application.Info.Version.ToString)
                End If

            Else

                'there is a calling application
                ' Get the x & y coordinates from the AddressPoint
                cmd = New OleDbCommand("Select OSAPR,AllFields, Easting, Northing, Start_Easting, Start_Northing, End_Easting, End_Northing From AddressPoint" & _
                    " Where [Key] = ?", dbCon)
                cmd.Parameters.AddWithValue("Key", lstDBResults.SelectedValue)
                rdr = cmd.ExecuteReader

                ' Check that the record can be found
                If rdr.HasRows Then
                    rdr.Read()

                    If mnuMarkLocation.Checked Then
                        MarkFlag = 1
                    Else
                        MarkFlag = 0
                    End If

                    'see if the easting has been used instead
                    'to preserve compatibility only replace easting if its value = 0
                    If Not Convert.IsDBNull(rdr("Easting")) And Not Convert.IsDBNull(rdr("Northing")) Then
                        ' look for the "centre" coordinates
                        If rdr("Easting") > 0 And rdr("Northing") > 0 Then
                            xMap = CLng(CDbl(rdr("Easting")))
                            yMap = CLng(CDbl(rdr("Northing")))
                        ElseIf Not Convert.IsDBNull(rdr("Start_Easting")) And Not Convert.IsDBNull(rdr("End_Easting")) And Not Convert.IsDBNull(rdr("Start_Northing")) And Not Convert.IsDBNull(rdr("End_Northing")) Then
                            ' If no "central" coordinates then use the midpoint of the linear coordinates
                            xMap = CLng((CDbl(rdr("Start_Easting")) + CDbl(rdr("End_Easting"))) / 2)
                            yMap = CLng((CDbl(rdr("Start_Northing")) + CDbl(rdr("End_Northing"))) / 2)
                        Else
                            xMap = 0
                            yMap = 0
                        End If
                    ElseIf Not Convert.IsDBNull(rdr("Start_Easting")) And Not Convert.IsDBNull(rdr("End_Easting")) And Not Convert.IsDBNull(rdr("Start_Northing")) And Not Convert.IsDBNull(rdr("End_Northing")) Then
                        ' If no "central" coordinates then use the midpoint of the linear coordinates
                        xMap = CLng((CDbl(rdr("Start_Easting")) + CDbl(rdr("End_Easting"))) / 2)
                        yMap = CLng((CDbl(rdr("Start_Northing")) + CDbl(rdr("End_Northing"))) / 2)
                    Else
                        xMap = 0
                        yMap = 0
                    End If

                    If gvCalledBy = "Access" Then 'if Access then close the form and send data via DDE
                        ' Display the Coordinates to transfer to DDE

                        If gvDebug Then MessageBox.Show("ACCESS: " & rdr("OSAPR") & "##" & rdr("AllFields") & "##" & xMap & "##" & _
                                     yMap & "##" & MarkFlag & "##" & CInt(zoomScale) & "##" & gvPointStyle)

                        retVal = rdr("OSAPR") & "##" & rdr("AllFields") & "##" & xMap & "##" & _
                                     yMap & "##" & MarkFlag & "##" & CInt(zoomScale) & "##" & gvPointStyle

                        'waits for response from calling application
                        While retVal <> ""
                            Application.DoEvents()
                        End While

                        ' End the App completely.
                        '05-09-05 a client reported locks being set within MapInfo - theory was that some 
                        'front end applications did not clear the locks because the EndApp was not issued
                        End

                    Else

                        If gvCalledBy.ToUpper = "ARCMAP" Then
                            If xMap <> 0 And yMap <> 0 Then
                                If gvDebug Then MessageBox.Show("ARCMAP: ADDRESSFINDER:" & xMap & "#" & yMap & "#" & lstDBResults.SelectedValue & "#" & MarkFlag & "#" & CInt(zoomScale) _
                                    & "#" & gvPointStyle)

                                ' Assign the ddeCmd variable
                                ddeCmd = "ADDRESSFINDER:" & xMap & "#" & yMap & "#" & lstDBResults.SelectedValue & "#" & MarkFlag & "#" & CInt(zoomScale) _
                                    & "#" & gvPointStyle

                                'this message needs to be sent before processing can continue
                                Shell(My.Application.Info.DirectoryPath & "\XG_ADD_CALL_ARCMAP.exe """ & ddeCmd & """", AppWinStyle.MinimizedFocus)

                            Else
                                MessageBox.Show("Incorrect coordinates on " & lstDBResults.SelectedValue & ". Please check before retrying.", "Incorrect Coodinates", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                            End If

                        Else 'MAPINFO and other calling apps

                            myDDEClient = New NDde.Client.DdeClient("MapInfo", "XG_ADD.MBX")

                            intRetCode = myDDEClient.TryConnect

                            If intRetCode = 0 Then 'RetCode 0 = Success
                                'sending an empty command effectively tells MI that the sending app is ready to receive
                                intRetCode = myDDEClient.TryExecute("No", 2000)

                                If intRetCode = 0 Then
                                    If xMap <> 0 And yMap <> 0 Then
                                        If gvDebug Then MessageBox.Show("Else: LinkExecute " & xMap & "#" & yMap & "#" & lstDBResults.SelectedValue & "#" & MarkFlag & "#" & CInt(zoomScale) _
                                              & "#" & gvPointStyle)

                                        ' Assign the ddeCmd variable
                                        ddeCmd = xMap & "#" & yMap & "#" & lstDBResults.SelectedValue & "#" & MarkFlag & "#" & CInt(zoomScale) _
                                            & "#" & gvPointStyle

                                        'put the command here
                                        myDDEClient.Execute(ddeCmd, 2000)

                                    Else
                                        MessageBox.Show("Incorrect coordinates on " & lstDBResults.SelectedValue & ". Please check before retrying.", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    End If


                                    If Not Me.Visible Then
                                        'show Find Address if it's not visible
                                        Me.Show()
                                    End If

                                    'force focus to calling application
                                    AppActivate(gvCalledBy)

                                Else
                                    MessageBox.Show("Could not connect to " & gvCalledBy, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End If

                                ' Close the current connection
                                myDDEClient.Disconnect()

                            End If
                        End If

                    End If

                End If
            End If

            dbCon.Close()

        Catch ex As Exception
            If dbCon.State = ConnectionState.Open Then dbCon.Close()
            XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "AddressSelected", Me.Name)
        End Try

    End Sub

    Public Sub AdjustHeight(ByVal NumRecords As Integer)
        'trap error
        Try
            Dim intNewHeight As Integer

            If picStartImage.Visible Then
                'show the form in default size
                Me.Height = 240

            Else
                If NumRecords > gvMaxNumRows Then
                    NumRecords = gvMaxNumRows
                End If

                If NumRecords < gvMinNumRows Then
                    NumRecords = gvMinNumRows
                End If

                intNewHeight = NumRecords
                intNewHeight = CInt(intNewHeight * (intTwipsPerRow / 20))

                Me.Height = 184 + intNewHeight

            End If
        Catch ex As Exception
            'SEND TO ERROR LOG 
            XG_Error(gvDebug, ex.Message, ex.GetHashCode, My.Application.Info.ProductName, "AdjustHeight", Me.Name)
        End Try
    End Sub

End Class
