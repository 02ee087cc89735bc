' Picks the slide a presentation should jump to after a poll, by testing response counts against
' rules stored in the current slide's "Branches" tag. CheckBranches parses the tag into groups of
' BranchInfo records held in BranchesInfo. It then sums the counts of the items each rule names
' and passes the sum to CalculateCondition, which applies a count, percent or majority test. A
' passing rule with a non-zero slide ends the search and returns that slide; otherwise the result
' is 0 or a second slide left by a failed rule.
Imports Turning
Imports Lorvonia.TTSessionLibrary
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Module ConditionalBranching
   ''' <summary>
   ''' Values match the third field of a tag record; a record with 0 here is treated by
   ''' CheckBranches as an item-only entry whose count is pooled into the next rule.
   ''' </summary>
   Public Enum BranchComparison
      GreaterThan = 1
      LessThan = 2
      EqualTo = 3
      NotEqualTo = 4
      GreaterOrEqualTo = 5
      LessOrEqualTo = 6
   End Enum
   ''' <summary>
   ''' Fourth field of a tag record: Count compares the raw sum, Percent converts it to a share of
   ''' all responses, and Majority compares it with the other answers.
   ''' </summary>
   Public Enum BranchCondition
      Count = 1
      Percent = 2
      Majority = 3
   End Enum
   ''' <summary>
   ''' One group of records; a group starts at each record whose logical field is 0, and Count
   ''' always equals the length of Branches.
   ''' </summary>
   Public Structure BranchesInfo
      Dim Branches() As BranchInfo
      Dim Count As Integer
      ''' <summary>
      ''' Grows the array by one and fills the new last slot, so records keep their tag order;
      ''' Branch2 stays 0 for six-field records.
      ''' </summary>
      Public Sub AddBranch(ByVal Log As Integer, ByVal Item As Integer, ByVal Comp As BranchComparison, ByVal Cond As BranchCondition, ByVal Value As Integer, ByVal Branch As Integer, Optional ByVal Branch2 As Integer = 0)
         ReDim Preserve Branches(Count)
         Branches(Count).Logical = Log
         Branches(Count).Item = Item
         Branches(Count).Comparison = Comp
         Branches(Count).Condition = Cond
         Branches(Count).Value = Value
         Branches(Count).Branch = Branch
         Branches(Count).Branch2 = Branch2
         Count += 1
      End Sub
   End Structure
   ''' <summary>
   ''' One parsed tag record; Item is a 1-based result index where 0 means the number of correct
   ''' answers, and Branch and Branch2 are slide numbers.
   ''' </summary>
   Public Structure BranchInfo
      Dim Logical As Integer
      Dim Item As Integer
      Dim Comparison As BranchComparison
      Dim Condition As BranchCondition
      Dim Branch As Integer
      Dim Branch2 As Integer
      Dim Value As Integer
   End Structure
   Function CheckBranches(ByRef CurSlide As PowerPoint.Slide, ByVal Results As TTResults) As Integer
      Dim sBranches() As String, sParms() As String
      Dim Branches() As BranchesInfo
      Dim i As Integer, j As Integer, k As Integer, l As Integer, m As Integer, n As Integer, Sum As Integer, Total As Integer, Count As Integer
      Dim Ignore As Boolean, FirstPass As Boolean
      Dim ItemList As New ArrayList
      Dim Used() As Boolean
      Dim MyMessage As TTNamedPipe.TTMessage

      ' Branching is switched off entirely outside English UI cultures.
      If Not System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.Equals("en") Then
         Return 0
      End If

      CheckBranches = 0
      ' Nothing is evaluated unless the slide carries rules and there is at least one result to
      ' count.
      If Not CurSlide.Tags.Item("Branches") = "" AndAlso Not Results Is Nothing AndAlso Results.Results.Count > 0 Then
         'Report to TotalVotes that ConditionalBranching was used
         MyMessage = g_oPipeClient.CreateMessage(TTNamedPipe.Messages.ClientMessages.REPORTPRESENTINFO)
         MyMessage.Value("UsedConditionalBranching") = True
         g_oPipeClient.SendMessage(MyMessage)
         'Protect this collection, there should by multiples of 6 or 8 items in it
         sBranches = Split(CurSlide.Tags.Item("Branches"), ";")
         ' Used flags the result items already summed, so the Majority test compares only against
         ' answers outside the sum; it is recreated all-False after each test.
         ReDim Used(Results.Results.Count - 1)
         k = -1
         For i = 0 To UBound(sBranches)
            sParms = Split(sBranches(i), ",")
            ' Fields are logical, item, comparison, condition, value and slide, plus a second
            ' slide when there are eight; the eighth field is not read. Records of other lengths,
            ' or naming an item beyond the results or a slide beyond the presentation, are
            ' dropped.
            If (sParms.Length = 6 Or sParms.Length = 8) AndAlso (Val(sParms(1)) <= Results.Results.Count And Val(sParms(5)) <= PPApp.ActivePresentation.Slides.Count) Then
               ' The first kept record always opens a group, so k is valid even if its logical
               ' field is not 0.
               If sParms(0) = "0" Or k = -1 Then
                  k += 1
                  ReDim Preserve Branches(k)
               End If
               If sParms.Length = 6 Then
                  Branches(k).AddBranch(Val(sParms(0)), Val(sParms(1)), Val(sParms(2)), Val(sParms(3)), Val(sParms(4)), Val(sParms(5)))
               ElseIf sParms.Length = 8 Then
                  Branches(k).AddBranch(Val(sParms(0)), Val(sParms(1)), Val(sParms(2)), Val(sParms(3)), Val(sParms(4)), Val(sParms(5)), Val(sParms(6)))
               End If
            End If
         Next
         ' Total is the number of responses, the denominator for Percent and Majority.
         Total = Results.Responses
         For j = 0 To k
            ' FirstPass means no rule in this group has been tested yet; Ignore means a rule
            ' passed without a slide of its own, so its success carries forward.
            FirstPass = True : Ignore = False
            ItemList.Clear()
            For l = 0 To UBound(Branches(j).Branches)
               ' A logical-1 record reached after a tested rule failed ends this group with the
               ' last record's second slide; the next group may still replace that result.
               If Branches(j).Branches(l).Logical = 1 And Not FirstPass And Not Ignore Then
                  CheckBranches = Branches(j).Branches(UBound(Branches(j).Branches)).Branch2
                  Exit For
               Else
                  ' Entries with no comparison and no slide only add their item to the pool for
                  ' the next rule.
                  If Branches(j).Branches(l).Comparison = 0 And Branches(j).Branches(l).Branch = 0 Then
                     'This is the end of a series of branches, they had same item, Condidion and Value, all of which were false, so exit, 
                     ' m contains the last OR branch
                     ItemList.Add(l)
                  ElseIf Branches(j).Branches(l).Comparison > 0 Then
                     ' n accumulates the counts of every pooled item plus the rule's own item.
                     n = 0
                     ItemList.Add(l)
                     For m = 0 To ItemList.Count - 1

                        If m < ItemList.Count - 1 Then

                           If Branches(j).Branches(ItemList.Item(m)).Item > 0 Then
                              n += Val(Results.Result(Branches(j).Branches(ItemList.Item(m)).Item - 1).Count)
                              Used(Branches(j).Branches(ItemList.Item(m)).Item - 1) = True
                           End If
                           ' The test always uses record l's comparison, condition and value,
                           ' whichever pooled entry triggered it; entries with logical 2 are
                           ' skipped while Ignore is set.
                           If Branches(j).Branches(ItemList.Item(m + 1)).Logical <> 1 AndAlso (Not Branches(j).Branches(ItemList.Item(m)).Logical = 2 Or Branches(j).Branches(ItemList.Item(m)).Logical = 2 And Not Ignore) Then
                              If CalculateCondition(Branches(j).Branches(l), Total, n, Results, Used) Then
                                 ' A pass counts only if the entry is not logical 1, or this is
                                 ' the group's first test, or an earlier rule already passed.
                                 If Not Branches(j).Branches(ItemList.Item(m)).Logical = 1 Or Branches(j).Branches(ItemList.Item(m)).Logical = 1 And FirstPass Or Branches(j).Branches(ItemList.Item(m)).Logical = 1 And Ignore Then
                                    'last item was an OR and it was true we don't need to check the rest of this branch
                                    If Branches(j).Branches(l).Branch = 0 Then
                                       Ignore = True
                                    Else
                                       CheckBranches = Branches(j).Branches(l).Branch
                                       Exit Function
                                    End If
                                 End If
                              Else
                                 'restart the condition list
                                 CheckBranches = Branches(j).Branches(l).Branch2
                                 ' On failure the second slide becomes the provisional result and
                                 ' n restarts, so later pooled items are judged on their own.
                                 Ignore = False
                                 n = 0
                              End If
                              FirstPass = False
                              ReDim Used(Results.Results.Count - 1)
                           End If
                        Else
                           'Check if last item is false and if so, then add count to N
                           If Branches(j).Branches(ItemList.Item(m)).Item > 0 Then
                              ' The last pooled entry is the rule record itself; unlike earlier
                              ' entries, n is not reset when this test fails.
                              n += Val(Results.Results(Branches(j).Branches(ItemList.Item(m)).Item - 1).Count)
                              Used(Branches(j).Branches(ItemList.Item(m)).Item - 1) = True
                           End If

                           If Not Branches(j).Branches(ItemList.Item(m)).Logical = 2 Or Branches(j).Branches(ItemList.Item(m)).Logical = 2 And Not Ignore Then
                              ' For example, the record 0,2,1,1,10,5 alone sums the second
                              ' result's count; with 12, 12 > 10 passes and 5 is returned, while
                              ' with 8 the result becomes Branch2, 0 here.
                              If CalculateCondition(Branches(j).Branches(l), Total, n, Results, Used) Then
                                 If Not Branches(j).Branches(ItemList.Item(m)).Logical = 1 Or Branches(j).Branches(ItemList.Item(m)).Logical = 1 And FirstPass Or Branches(j).Branches(ItemList.Item(m)).Logical = 1 And Ignore Then
                                    'last item was an OR and it was true we don't need to check the rest of this branch
                                    If Branches(j).Branches(l).Branch = 0 Then
                                       Ignore = True
                                    Else
                                       CheckBranches = Branches(j).Branches(l).Branch
                                       Exit Function
                                    End If
                                 End If
                              Else
                                 'restart the condition list
                                 CheckBranches = Branches(j).Branches(l).Branch2
                                 Ignore = False
                              End If
                              FirstPass = False
                              ReDim Used(Results.Results.Count - 1)
                           End If
                        End If
                     Next m
                     'End of conditions, if true, go to slide, otherwise reset and check
                     If Branches(j).Branches(l).Branch > 0 And Ignore Then
                        'Go to the this slide
                        CheckBranches = Branches(j).Branches(l).Branch
                        Exit Function
                     End If
                     ' The pool is emptied so the next rule starts with only its own items.
                     ItemList.Clear()
                  End If
               End If
            Next l
         Next j
      End If
   End Function
   ''' <summary>
   ''' Sum and Total are local copies, so changes here do not reach the caller; Used is only read.
   ''' </summary>
   Function CalculateCondition(ByRef Branch As BranchInfo, ByVal Total As Integer, ByVal Sum As Integer, ByVal oResults As TTResults, ByVal Used() As Boolean) As Boolean
      Dim i As Integer, Highest As Integer

      CalculateCondition = False
      ' Item 0 ignores the pooled count and tests the number of correct answers instead.
      If Branch.Item = 0 Then
         Sum = CInt(oResults.TotalCorrect)
      End If
      Select Case Branch.Condition
         Case BranchCondition.Count, BranchCondition.Percent
            If Branch.Condition = BranchCondition.Percent Then
               If Total > 0 Then
                  ' CInt rounds to nearest, with halves going to the even number; 7 of 20
                  ' responses gives 35, and with no responses the raw count is compared.
                  Sum = CInt(Sum / Total * 100)
               End If
            End If
            Select Case Branch.Comparison
               Case BranchComparison.GreaterThan
                  If Sum > Branch.Value Then
                     CalculateCondition = True
                  End If
               Case BranchComparison.LessThan
                  If Sum < Branch.Value Then
                     CalculateCondition = True
                  End If
               Case BranchComparison.EqualTo
                  If Sum = Branch.Value Then
                     CalculateCondition = True
                  End If
               Case BranchComparison.NotEqualTo
                  If Sum <> Branch.Value Then
                     CalculateCondition = True
                  End If
               Case BranchComparison.GreaterOrEqualTo
                  If Sum >= Branch.Value Then
                     CalculateCondition = True
                  End If
               Case BranchComparison.LessOrEqualTo
                  If Sum <= Branch.Value Then
                     CalculateCondition = True
                  End If
            End Select
         ' Majority starts true, so comparisons other than EqualTo and NotEqualTo always pass.
         Case BranchCondition.Majority
            CalculateCondition = True
            If Branch.Item = 0 Then
               Select Case Branch.Comparison
                  Case BranchComparison.EqualTo
                     ' Correct answers must be more than half: 11 of 20 passes EqualTo and 10 of
                     ' 20 does not; NotEqualTo is the exact opposite.
                     If Sum <= (Total - Sum) Then CalculateCondition = False
                  Case BranchComparison.NotEqualTo
                     If Sum > (Total - Sum) Then CalculateCondition = False
               End Select
            Else
               Highest = 0
               ' Highest is the largest count among items outside the pooled sum; with counts 5,
               ' 9, 4 and item 2 used, Highest is 5.
               For i = 0 To UBound(Used)
                  If Not Used(i) AndAlso Val(oResults.Result(i).Count) > Highest Then Highest = Val(oResults.Result(i).Count)
               Next
               Select Case Branch.Comparison
                  Case BranchComparison.EqualTo
                     ' EqualTo passes only when the pooled sum strictly beats every other answer,
                     ' so a tie fails; NotEqualTo passes in exactly the other cases.
                     If Sum <= Highest Then CalculateCondition = False
                  Case BranchComparison.NotEqualTo
                     If Sum > Highest Then CalculateCondition = False
               End Select
            End If
      End Select
   End Function
End Module
