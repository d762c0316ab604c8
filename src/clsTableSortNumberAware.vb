Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase

<ProgId("LorvoNia.clsTableSortNumberAware")> Public Class clsTableSortNumberAware
  Implements ITableSortCallBack

  Private Function ITableSortCallBack_Compare(ByVal value1 As Object, ByVal value2 As Object, ByVal FieldIndex As Integer, ByVal fieldSortIndex As Integer) As Integer Implements ITableSortCallBack.Compare
    ITableSortCallBack_Compare = CompareStringsWithNumbers(value1, value2)
  End Function


  Private Function ContainsNumber(ByRef Expression As Object) As Boolean
    'Tests if a string has numbers inside, this should be a feature in VB
    Dim i As Object
    Dim n As Object
    ContainsNumber = False
    For n = 1 To Len(Expression) Step 1
      i = Mid(CStr(Expression), n, 1)
      If IsNumeric(i) Then
        ContainsNumber = True
        Exit For
      End If
    Next
  End Function

  Private Function SeparateNumbers(ByRef Expression As Object) As Object
    Dim ExpressionLength As Object
    Dim i As Object
    Dim n As Object
    Dim LastWasNumber As Boolean
    Dim MyOut As String
    ExpressionLength = Len(Expression)
    LastWasNumber = False
    For n = 1 To ExpressionLength Step 1
      i = Mid(CStr(Expression), n, 1)
      If IsNumeric(i) Then ' hey, if it's a number...
        If LastWasNumber = False Then ' If the last charactcter is not a number, it means that it's the beggining of the number
          LastWasNumber = True
          If n = 1 Then 'If it starts with number, don't add the heading space
            MyOut = MyOut & i
          Else
            MyOut = MyOut & " " & i
          End If
        Else ' Otherwise, junst add it to the following of the number
          LastWasNumber = True
          MyOut = MyOut & i
        End If
      Else 'not number...
        If LastWasNumber = True Then 'Was the last character a number? That means it stopped being a number
          LastWasNumber = False
          If n = 1 Then ' If it starts with a letter, don't add the heading space
            MyOut = MyOut & i
          Else
            MyOut = MyOut & " " & i
          End If
        Else
          LastWasNumber = False
          MyOut = MyOut & i
        End If
      End If
    Next
    SeparateNumbers = MyOut
  End Function


  Private Function CompareStringsWithNumbers(ByVal value1 As Object, ByVal value2 As Object) As Integer
    'compares strings with numbers correctly
    'If we have asds 12 and asds 2, assd 12 will be greater because we do a text comparison '1' is > than '2' (Text)
    'We need to first detect if one of the characters is a number, if it is, convert them to real numbers and compare as such.
    'If its true that the last string can have a number, but then we need to split the original string by numbers, then by chars, and if theres a number in the same position on both, compare the numbers first
    'Example:
    'String1 = "asds 12 hello"
    'String2 = "asds 14 hello"
    'The function should compare the words and spaces first
    'Then it should stop at 12 because it's a number
    'if it's the same, then continue comparing and see if they are the same.
    'And last, if the compare was equal, compare the next set of words, spaces and...
    '
    ' if strings are ("Attachment 10.pdf", "Attachment 2.pdf"),
    ' if numeric then ("10.pdf", "2.pdf"),
    ' else comparison is: "1" < "2", which is equal to "10.pdf" < "2.pdf" (as strings), which is false.
    ' this function will, with numeric set to True, correctly compare
    '
    Dim value1ItemCount As Object
    Dim value2ItemCount As Object
    Dim k As Object
    Dim LngResult As Object
    Dim SpaceDelimitedV1 As Object
    Dim SpaceDelimitedV2 As Object
    Dim SpaceDelimitedV1Item As Object
    Dim SpaceDelimitedV2Item As Object

    Dim v1Value As Object
    Dim v2Value As Object
    SpaceDelimitedV1 = Split(CStr(If(IsDBNull(value1), "", value1)), " ", -1, CompareMethod.Text)
    SpaceDelimitedV2 = Split(CStr(If(IsDBNull(value2), "", value2)), " ", -1, CompareMethod.Text)
    value1ItemCount = UBound(SpaceDelimitedV1)
    value2ItemCount = UBound(SpaceDelimitedV2)
    If value1ItemCount > value2ItemCount Then
      k = value2ItemCount
    Else
      k = value1ItemCount
    End If
    LngResult = 0
    For I As Object = 0 To k Step 1
      SpaceDelimitedV1Item = SpaceDelimitedV1(I)
      SpaceDelimitedV2Item = SpaceDelimitedV2(I)
      If IsNumeric(SpaceDelimitedV1Item) And IsNumeric(SpaceDelimitedV2Item) Then
        v1Value = CDbl(SpaceDelimitedV1Item)
        v2Value = CDbl(SpaceDelimitedV2Item)
        If v1Value > v2Value Then
          LngResult = 1
        ElseIf v1Value < v2Value Then
          LngResult = -1
        End If
      ElseIf ContainsNumber(SpaceDelimitedV1Item) And ContainsNumber(SpaceDelimitedV2Item) Then
        'Seperate the number from the rest of the string here
        LngResult = CompareStringsWithNumbers(SeparateNumbers(SpaceDelimitedV1Item), SeparateNumbers(SpaceDelimitedV2Item))
      Else
        LngResult = StrComp(SpaceDelimitedV1Item, SpaceDelimitedV2Item, CompareMethod.Text)
      End If
      If LngResult <> 0 Then
        Exit For
      End If
    Next

    If (LngResult = 0) And (value1ItemCount > value2ItemCount) Then
      'This only gets executed when the first characters match
      LngResult = 1
    ElseIf (LngResult = 0) And (value1ItemCount < value2ItemCount) Then
      'This only gets executed when the first characters match
      LngResult = -1
    End If
    CompareStringsWithNumbers = CInt(LngResult)
  End Function

End Class
