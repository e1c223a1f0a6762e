' Holds actual-capacity calculation records read from DataSet tables, and turns a looked-up record
' into either a numeric correction factor or a readable formula text. The two constructors fill
' the collection from a table, numbering keys from 1 or reading them from a Key column, and
' CreateItem supplies each item object. The shared GetFactor and GetFormula both search
' FixedDatas.ActualCapacityCalculations for the first record whose FormulaID matches and whose X
' and Y ranges contain the condition values, then branch on that record's Ftype. GetFactorFreshAir
' picks a key by region and by heating or cooling, and falls back to built-in polynomials;
' GetFormulaFreshAir returns the text of those polynomials.
Imports System.Linq

Public Class FixedActualCapacityCalculations
  Inherits DataFixedKeyCollectionBase(Of FixedActualCapacityCalculations, Integer, FixedActualCapacityCalculation)
  ''' <summary>
  ''' Name of the table the DataSet constructor reads; if the DataSet has no table of this name, the
  ''' collection stays empty.
  ''' </summary>
  Private Const _tableName As String = "FixedActualCapacityCalculations"
  ''' <summary>
  ''' Rows get consecutive keys in table row order, so three rows give keys 1, 2 and 3; a key
  ''' reflects a row's position, not any column value.
  ''' </summary>
  Public Sub New(ByRef ds As DataSet)
    '設備共通＝共通
    If ds.Tables.Contains(_tableName) = True Then
      Dim tb As DataTable
      tb = ds.Tables(_tableName)
      Dim key As Integer

      key = 1
      For Each row As DataRow In tb.Rows
        ' The object Add returns for this key fills its own fields from the current row through
        ' ReadFieldXML.
        Me.Add(key).ReadFieldXML(tb, row)
        key += 1

      Next
    End If
  End Sub
  ''' <summary>
  ''' Data set and table names searched by the list constructor; the data set name is matched by
  ''' upper-casing both sides, so case does not matter.
  ''' </summary>
  Private Const _xmlDataSetName As String = "01_OutdoorUnit"
  Private Const _xmlTableName As String = "ActualCapacityCalculation"
  Public Sub New(xmlDataSets As List(Of DataSet))
    Dim ds As DataSet
    ' Find returns the first data set with a matching name, or Nothing, in which case nothing is
    ' loaded.
    ds = xmlDataSets.Find(Function(x) x.DataSetName.ToUpper = _xmlDataSetName.ToUpper)

    If ds IsNot Nothing Then
      If ds.Tables.Contains(_xmlTableName) = True Then
        Dim tb As DataTable
        tb = ds.Tables(_xmlTableName)
        For Each row In tb.Rows
          ' Here the keys come from each row's Key column instead of a running counter, so the
          ' table itself decides the Integer key used by Add.
          Me.Add(row.Item("Key")).ReadFieldXML(tb, row)
        Next
      End If
    End If
  End Sub
  Public Sub ReLinkRelation()
  End Sub
  ''' <summary>
  ''' Supplies the item object for a key, built from this collection and that key.
  ''' </summary>
  Protected Overrides Function CreateItem(key As Integer) As Object
    Return New FixedActualCapacityCalculation(Me, key)
  End Function

  ''' <summary>
  ''' Strips spaces, CR and LF from a coefficient's text so that it can be placed inside a formula
  ''' string, e.g. "-1.5 E-3" followed by a line break becomes "-1.5E-3"; Nothing or empty input
  ''' yields an empty string.
  ''' </summary>
  Private Shared Function GetEStr(s As String) As String
    If s Is Nothing OrElse s = "" Then
      Return ""
    Else
      s = s.Replace(" ", "")
      s = s.Replace(vbCrLf, "")
      s = s.Replace(vbCr, "")
      s = s.Replace(vbLf, "")
      Return s
    End If
  End Function
  ''' <summary>
  ''' Evaluates the record chosen by formulaName and the condition values at param, writes the
  ''' result to factor and returns True on success. paramCond is tested against the record's X range
  ''' and paramCond2, when given, against its Y range; param, param2 and param3 are the evaluation
  ''' inputs and may differ from the conditions. Returns False for an empty name, no matching
  ''' record, an unknown type, a failed Direct evaluation or any exception. When no record matches,
  ''' factor keeps the value the caller passed in.
  ''' </summary>
  Public Shared Function GetFactor(formulaName As String,
                                   param As Decimal, ByRef factor As Decimal, paramCond As Decimal,
                                   Optional ByVal param2 As Decimal? = Nothing,
                                   Optional ByVal paramCond2 As Decimal? = Nothing,
                                   Optional ByVal param3 As Decimal? = Nothing
                                   ) As Boolean
    If formulaName Is Nothing OrElse formulaName = "" Then
      GetFactor = False
    Else
      Try
        ' A bound of -1 means that end is open. XminEQDec is an inclusive lower bound and
        ' XmaxLESSDec an exclusive upper bound, so the four branches cover no bound, lower only,
        ' upper only, and both. The Y bounds are tested the same way against paramCond2 and are
        ' ignored when it is Nothing. For example, XminEQDec 20 with XmaxLESSDec -1 accepts
        ' paramCond 25 but not 19.9. FirstOrDefault takes the first match in collection order, so
        ' overlapping ranges resolve by that order, and -1 itself cannot serve as a real bound.
        Dim f = FixedDatas.ActualCapacityCalculations.FirstOrDefault(Function(o) o IsNot Nothing AndAlso
                                                                       o.FormulaID IsNot Nothing AndAlso o.FormulaID = formulaName AndAlso
                                                                       ((True = (o.XminEQDec = -1D AndAlso o.XmaxLESSDec = -1D) AndAlso
                                                                           If(paramCond2 IsNot Nothing, True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec = -1D) OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec = -1D) AndAlso o.YminEQDec <= paramCond2 OrElse
                                                                                                 True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso paramCond2 < o.YmaxLESSDec OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso paramCond2 < o.YmaxLESSDec AndAlso o.YminEQDec <= paramCond2, True)
                                                                       ) OrElse
                                                                       (True = (o.XminEQDec <> -1D AndAlso o.XmaxLESSDec = -1D) AndAlso o.XminEQDec <= paramCond AndAlso
                                                                           If(paramCond2 IsNot Nothing, True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec = -1D) OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec = -1D) AndAlso o.YminEQDec <= paramCond2 OrElse
                                                                                                 True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso paramCond2 < o.YmaxLESSDec OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso paramCond2 < o.YmaxLESSDec AndAlso o.YminEQDec <= paramCond2, True)
                                                                      ) OrElse
                                                                       (True = (o.XminEQDec = -1D AndAlso o.XmaxLESSDec <> -1D) AndAlso paramCond < o.XmaxLESSDec AndAlso
                                                                           If(paramCond2 IsNot Nothing, True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec = -1D) OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec = -1D) AndAlso o.YminEQDec <= paramCond2 OrElse
                                                                                                 True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso paramCond2 < o.YmaxLESSDec OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso paramCond2 < o.YmaxLESSDec AndAlso o.YminEQDec <= paramCond2, True)
                                                                      ) OrElse
                                                                       (True = (o.XminEQDec <> -1D AndAlso o.XmaxLESSDec <> -1D) AndAlso paramCond < o.XmaxLESSDec AndAlso o.XminEQDec <= paramCond AndAlso
                                                                           If(paramCond2 IsNot Nothing, True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec = -1D) OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec = -1D) AndAlso o.YminEQDec <= paramCond2 OrElse
                                                                                                 True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso paramCond2 < o.YmaxLESSDec OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso paramCond2 < o.YmaxLESSDec AndAlso o.YminEQDec <= paramCond2, True)
                                                                      ))
                                                                    )
        If f Is Nothing Then
          GetFactor = False
          Exit Function
        End If
        ' factor is reset only once a record is found; from here on, an exception can leave factor
        ' at zero or at a partial sum while the call returns False.
        factor = Decimal.Zero
        Select Case f.Ftype
          Case Ftype.Poly
            ' Sixth-degree polynomial with Factor1 for param^6 down to Factor7 as the constant.
            ' For example, Factor5 1, Factor6 2 and Factor7 3 with the rest 0 give 4 + 4 + 3 = 11
            ' at param 2. The ^ operator works in Double, and a result too large for Decimal
            ' throws on assignment and ends in the Catch.
            factor = factor + f.Factor1Dec * (param ^ 6)
            factor = factor + f.Factor2Dec * (param ^ 5)
            factor = factor + f.Factor3Dec * (param ^ 4)
            factor = factor + f.Factor4Dec * (param ^ 3)
            factor = factor + f.Factor5Dec * (param ^ 2)
            factor = factor + f.Factor6Dec * param
            factor = factor + f.Factor7Dec
            GetFactor = True
          Case Ftype.Exp
            Dim a = f.Factor1Dec
            Dim b = f.Factor2Dec
            Dim c = f.Factor3Dec
            ' a * e^(b*param) + c, computed through Math.Exp in Double and converted back to
            ' Decimal on assignment.
            factor = a * Math.Exp(b * param) + c
            GetFactor = True
          Case Ftype.Log
            Dim a = f.Factor1Dec
            Dim b = f.Factor2Dec
            ' Math.Log is the natural logarithm. A param at or below zero gives NaN or negative
            ' infinity, which cannot become a Decimal, so the call ends in the Catch and returns
            ' False.
            factor = a * Math.Log(param) + b
            GetFactor = True
          Case Ftype.Power
            Dim a = f.Factor1Dec
            Dim b = f.Factor2Dec
            Dim c = f.Factor3Dec
            ' ^ binds tighter than *, so this is a * (param^b) + c.
            factor = a * param ^ b + c
            GetFactor = True
          Case Ftype.Direct
            ' The record's FormulaText is evaluated with param first, then param2 and param3 when
            ' given, appended under the "$" marker in that order; passing param3 without param2
            ' puts param3 in the second Parameter entry.
            Dim evalTable = New FormulaParser.EVal()
            evalTable.ParamType = FormulaParser.EVal.ParamTypes.SequenceType
            evalTable.ParamChar.Add("$")
            evalTable.Parameter.Add(param)
            If param2 IsNot Nothing Then
              evalTable.Parameter.Add(param2)
            End If
            If param3 IsNot Nothing Then
              evalTable.Parameter.Add(param3)
            End If


            factor = evalTable.Evaluate(f.FormulaText)

            Dim ret = evalTable.Success

            ' After a failed evaluation, factor holds 1 instead of whatever Evaluate produced, and
            ' False is returned.
            If ret = False Then
              factor = 1
            End If
            evalTable = Nothing
            GetFactor = ret
          Case Ftype.PipeH1
            ' Uses only the inputs and none of the record's factors: 1 - (1 - param) * param2^2.
            ' For example, param 0.9 and param2 0.5 give 1 - 0.1 * 0.25 = 0.975. param2 must be
            ' given, because a missing value leaves the Nullable result empty and the conversion
            ' to Decimal throws into the Catch.
            factor = 1 - (1 - param) * param2 * param2

            GetFactor = True
          Case Ftype.PipeH2
            ' Same shape, with param2 * param3 as one combined value: param 0.9, param2 0.5 and
            ' param3 2 give 1 - 0.1 * 1 = 0.9. Both optional inputs are needed here.
            factor = 1 - (1 - param) * (param2 * param3) * (param2 * param3)

            GetFactor = True
          Case Ftype.Divercity1
            Dim a = f.Factor1Dec
            Dim b = f.Factor2Dec
            Dim c = f.Factor3Dec
            Dim d = f.Factor4Dec
            Dim e = f.Factor5Dec
            ' ((a * param2 + b) * (param - c) / d) + e. For example, a 0.1, b 0.5, param2 2, param
            ' 30, c 20, d 10 and e 1 give 0.7 * 10 / 10 + 1 = 1.7. A d of zero throws, and the
            ' call returns False.
            factor = ((a * param2 + b) * (param - c) / d) + e
            GetFactor = True
          Case Ftype.Divercity2
            Dim a = f.Factor1Dec
            Dim b = f.Factor2Dec
            ' Linear in param2 alone; paramCond still helps choose the record, but param does not
            ' enter the result.
            factor = a * param2 + b
            GetFactor = True
          ' A record type outside these cases returns False, with factor already reset to zero.
          Case Else
            GetFactor = False
        End Select
      Catch ex As Exception
        GetFactor = False
      End Try
    End If
  End Function
  ''' <summary>
  ''' Builds a readable text of the formula GetFactor would use for the same name and conditions,
  ''' writing paramText, param2 and param3 as the labels for $1, $2 and $3. cndValue and cndValue2
  ''' select the record exactly as paramCond and paramCond2 do in GetFactor. Returns False for an
  ''' empty name, no match or an unknown type, and formula stays untouched when no record matches.
  ''' </summary>
  Public Shared Function GetFormula(formulaName As String,
                                    param As Decimal, paramText As String,
                                    cndValue As Decimal, ByRef formula As String,
                                    Optional ByVal param2 As String = "", Optional cndValue2 As Decimal? = Nothing,
                                    Optional ByVal param3 As String = "", Optional cndValue3 As Decimal? = Nothing
                                    ) As Boolean
    If formulaName Is Nothing OrElse formulaName = "" Then
      GetFormula = False
    Else
      Try
        ' Same range test as in GetFactor, so both methods pick the same record for the same name
        ' and condition values.
        Dim f = FixedDatas.ActualCapacityCalculations.FirstOrDefault(Function(o) o IsNot Nothing AndAlso
                                                                       o.FormulaID IsNot Nothing AndAlso o.FormulaID = formulaName AndAlso
                                                                       ((True = (o.XminEQDec = -1D AndAlso o.XmaxLESSDec = -1D) AndAlso
                                                                           If(cndValue2 IsNot Nothing, True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec = -1D) OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec = -1D) AndAlso o.YminEQDec <= cndValue2 OrElse
                                                                                                 True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso cndValue2 < o.YmaxLESSDec OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso cndValue2 < o.YmaxLESSDec AndAlso o.YminEQDec <= cndValue2, True)
                                                                       ) OrElse
                                                                       (True = (o.XminEQDec <> -1D AndAlso o.XmaxLESSDec = -1D) AndAlso o.XminEQDec <= cndValue AndAlso
                                                                           If(cndValue2 IsNot Nothing, True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec = -1D) OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec = -1D) AndAlso o.YminEQDec <= cndValue2 OrElse
                                                                                                 True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso cndValue2 < o.YmaxLESSDec OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso cndValue2 < o.YmaxLESSDec AndAlso o.YminEQDec <= cndValue2, True)
                                                                      ) OrElse
                                                                       (True = (o.XminEQDec = -1D AndAlso o.XmaxLESSDec <> -1D) AndAlso cndValue < o.XmaxLESSDec AndAlso
                                                                           If(cndValue2 IsNot Nothing, True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec = -1D) OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec = -1D) AndAlso o.YminEQDec <= cndValue2 OrElse
                                                                                                 True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso cndValue2 < o.YmaxLESSDec OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso cndValue2 < o.YmaxLESSDec AndAlso o.YminEQDec <= cndValue2, True)
                                                                      ) OrElse
                                                                       (True = (o.XminEQDec <> -1D AndAlso o.XmaxLESSDec <> -1D) AndAlso cndValue < o.XmaxLESSDec AndAlso o.XminEQDec <= cndValue AndAlso
                                                                           If(cndValue2 IsNot Nothing, True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec = -1D) OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec = -1D) AndAlso o.YminEQDec <= cndValue2 OrElse
                                                                                                 True = (o.YminEQDec = -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso cndValue2 < o.YmaxLESSDec OrElse
                                                                                                 True = (o.YminEQDec <> -1D AndAlso o.YmaxLESSDec <> -1D) AndAlso cndValue2 < o.YmaxLESSDec AndAlso o.YminEQDec <= cndValue2, True)
                                                                      ))
                                                                    )


        If f Is Nothing Then
          GetFormula = False
          Exit Function
        End If
        formula = ""
        Select Case f.Ftype
          Case Ftype.Poly
            Dim factor As Decimal = Decimal.Zero
            ' Each nonzero coefficient is written from its raw text, cleaned by GetEStr, together
            ' with its power of paramText. " +" is inserted only before a positive coefficient
            ' that follows earlier terms, since a negative one carries its own minus sign. For
            ' example, Factor5 "1.5", Factor6 "-2" and Factor7 "3" with paramText T give
            ' "1.5*T^2-2*T  +3".
            Dim sep As String = ""
            factor = f.Factor1Dec
            If factor <> 0 Then
              If 0 < factor And formula.Length <> 0 Then
                sep = " +"
              End If
              formula = formula & sep & GetEStr(f.Factor1) & "*" & paramText & "^" & "6"
            End If
            sep = ""
            factor = f.Factor2Dec
            If factor <> 0 Then
              If 0 < factor And formula.Length <> 0 Then
                sep = " +"
              End If
              formula = formula & sep & GetEStr(f.Factor2) & "*" & paramText & "^" & "5"
            End If
            sep = ""
            factor = f.Factor3Dec
            If 0 <> factor Then
              If 0 < factor And formula.Length <> 0 Then
                sep = " +"
              End If
              formula = formula & sep & GetEStr(f.Factor3) & "*" & paramText & "^" & "4"
            End If
            sep = ""
            factor = f.Factor4Dec
            If factor <> 0 Then
              If 0 < factor And formula.Length <> 0 Then
                sep = " +"
              End If
              formula = formula & sep & GetEStr(f.Factor4) & "*" & paramText & "^" & "3"
            End If
            sep = ""
            factor = f.Factor5Dec
            If factor <> 0 Then
              If 0 < factor And formula.Length <> 0 Then
                sep = " +"
              End If
              formula = formula & sep & GetEStr(f.Factor5) & "*" & paramText & "^" & "2"
            End If
            sep = ""
            factor = f.Factor6Dec
            If factor <> 0 Then
              If 0 < factor And formula.Length <> 0 Then
                sep = " +"
              End If
              ' The linear term has no exponent and ends with a space, which shows up before any
              ' following separator.
              formula = formula & sep & GetEStr(f.Factor6) & "*" & paramText & " "
            End If
            sep = ""
            factor = f.Factor7Dec
            If factor <> 0 Then
              If 0 < factor And formula.Length <> 0 Then
                sep = " +"
              End If
              formula = formula & sep & GetEStr(f.Factor7)
            Else
              ' When every coefficient is zero the text would be empty, so "0" is written instead.
              If formula = "" Then
                formula = "0"
              End If
            End If
            GetFormula = True
          Case Ftype.Exp
            Dim a = f.Factor1Dec
            Dim b = f.Factor2Dec
            Dim c = f.Factor3Dec
            ' " + " is written only for a positive c; otherwise c's own text follows a space, so a
            ' negative c reads, for example, "2 * exp(-0.1 * X) -1".
            If 0 < c Then
              formula = GetEStr(f.Factor1) & " * exp(" & GetEStr(f.Factor2) & " * " & paramText & ")" & " + " & GetEStr(f.Factor3)
            Else
              formula = GetEStr(f.Factor1) & " * exp(" & GetEStr(f.Factor2) & " * " & paramText & ")" & " " & GetEStr(f.Factor3)
            End If
            GetFormula = True
          Case Ftype.Log
            Dim a = f.Factor1Dec
            Dim b = f.Factor2Dec
            ' Same sign handling as the Exp case, applied to the constant b; the text writes Log
            ' for the natural logarithm GetFactor computes.
            If 0 < b Then
              formula = GetEStr(f.Factor1) & " * " & "Log" & "(" & paramText & ")" & " + " & GetEStr(f.Factor2)
            Else
              formula = GetEStr(f.Factor1) & " * " & "Log" & "(" & paramText & ")" & " " & GetEStr(f.Factor2)
            End If
            GetFormula = True
          Case Ftype.Power
            Dim a = f.Factor1Dec
            Dim b = f.Factor2Dec
            Dim c = f.Factor3Dec
            ' Same sign handling for the constant c, with the exponent written from the raw text
            ' of Factor2.
            If 0 < c Then
              formula = GetEStr(f.Factor1) & " * " & paramText & " ^ " & GetEStr(f.Factor2) & " + " & GetEStr(f.Factor3)
            Else
              formula = GetEStr(f.Factor1) & " * " & paramText & " ^ " & GetEStr(f.Factor2) & " " & GetEStr(f.Factor3)
            End If
            GetFormula = True
          Case Ftype.Direct
            ' The stored FormulaText is shown as it is, followed by bracketed assignments of the
            ' labels to $1, $2 and $3; a label is left out when its text is empty.
            formula = f.FormulaText & ", [$1=" & paramText & "]"
            If param2 IsNot Nothing AndAlso param2 <> "" Then
              formula = formula & "[$2=" & param2.ToString & "]"
            End If
            If param3 IsNot Nothing AndAlso param3 <> "" Then
              formula = formula & "[$3=" & param3.ToString & "]"
            End If
            GetFormula = True
          Case Ftype.PipeH1
            ' Only $1 and $2 are listed, matching the two inputs the PipeH1 case of GetFactor
            ' reads.
            formula = f.FormulaText & ", [$1=" & paramText & "]"
            If param2 IsNot Nothing AndAlso param2 <> "" Then
              formula = formula & "[$2=" & param2.ToString & "]"
            End If
            GetFormula = True
          Case Ftype.PipeH2
            formula = f.FormulaText & ", [$1=" & paramText & "]"
            If param2 IsNot Nothing AndAlso param2 <> "" Then
              formula = formula & "[$2=" & param2.ToString & "]"
            End If
            If param3 IsNot Nothing AndAlso param3 <> "" Then
              formula = formula & "[$3=" & param3.ToString & "]"
            End If
            GetFormula = True
          Case Ftype.Divercity1
            Dim a = f.Factor1Dec
            Dim b = f.Factor2Dec
            Dim c = f.Factor3Dec
            Dim d = f.Factor4Dec
            Dim e = f.Factor5Dec
            ' Unlike the cases above, the numbers are written from the Decimal values rather than
            ' the raw texts. For example, a 0.1, b 0.5, c 20, d 10 and e 1 give "(0.1 * $2 + 0.5)
            ' * ($1 - 20) / 10 + 1", and a negative b shows as "+ -0.5".
            formula = "(" & a & " * $2 + " & b & ") * ($1 - " & c & ") / " & d & " + " & e
            formula = formula & ", [$1=" & paramText & "]"
            ' param2 defaults to an empty string, which yields "[$2=]".
            formula = formula & "[$2=" & param2.ToString & "]"
            GetFormula = True
          Case Ftype.Divercity2
            Dim a = f.Factor1Dec
            Dim b = f.Factor2Dec
            ' Only $2 appears, since the Divercity2 result in GetFactor depends on param2 alone.
            formula = a & " * $2 + " & b
            formula = formula & ", [$2=" & param2.ToString & "]"
            GetFormula = True
          Case Else
            GetFormula = False
        End Select
      Catch ex As InvalidOperationException
        GetFormula = False
      End Try
    End If
  End Function
  ''' <summary>
  ''' Returns a fresh-air correction factor for param, trying a table record first and a built-in
  ''' polynomial otherwise. The key is L01 for cooling and M01 for heating, or L02 and M02 in North
  ''' America. param serves as both the evaluation input and the X condition, with no Y condition.
  ''' Any False from GetFactor, whether from no record, a failed evaluation or an exception,
  ''' switches to the fallback, and both paths return True.
  ''' </summary>
  Public Shared Function GetFactorFreshAir(firstRegion As GlobalModule.FirstRegionKeys, isCool As Boolean, param As Decimal, ByRef factor As Decimal) As Boolean

    Dim calcKey = "M01" 'For Heat
    If isCool = True Then
      calcKey = "L01"
    End If
    If firstRegion = GlobalModule.FirstRegionKeys.NorthAmerica Then
      If isCool = True Then
        calcKey = "L02"
      Else
        calcKey = "M02"
      End If
    End If

    If GetFactor(calcKey, param, factor, param, Nothing, Nothing, Nothing) = True Then
      Return True
    Else

      ' Fallback coefficients: a quadratic for cooling and a cubic for heating, each with its own
      ' North America variant. For example, heating outside North America at param 0 gives just
      ' the constant 1. The Double result is converted to Decimal on assignment.
      If isCool Then
        Select Case firstRegion
          Case GlobalModule.FirstRegionKeys.NorthAmerica
            factor = -0.0004268640605 * param ^ 2 + 0.090251157632 * param - 3.530360983
          Case Else
            factor = -0.001365055383 * param ^ 2 + 0.11228455666 * param - 1.0737641661
        End Select
      Else
        Select Case firstRegion
          Case GlobalModule.FirstRegionKeys.NorthAmerica
            factor = 2.0195655435E-05 * param ^ 3 - 0.0031674702664 * param ^ 2 + 0.14444044778 * param - 1.0403760135
          Case Else
            factor = 0.00011875675938 * param ^ 3 - 0.0040257420139 * param ^ 2 + 0.0071402172303 * param + 1
        End Select
      End If
      Return True
    End If
  End Function
  ''' <summary>
  ''' Returns the fixed text of the fallback polynomials in GetFactorFreshAir, naming the input OWB
  ''' for cooling and ODB for heating, and returns True on every path. No table lookup is made here,
  ''' so a coefficient changed in GetFactorFreshAir must also be changed in this text to keep the
  ''' two in step.
  ''' </summary>
  Public Shared Function GetFormulaFreshAir(firstRegion As GlobalModule.FirstRegionKeys, isCool As Boolean, param As Decimal, ByRef formula As String) As Boolean
    If isCool Then
      Select Case firstRegion
        Case GlobalModule.FirstRegionKeys.NorthAmerica
          formula = "-4.268640605E-4 * OWB^2 + 9.0251157632E-2 * OWB - 3.530360983"
        Case Else
          formula = "-1.365055383E-3 * OWB^2 + 1.1228455666E-1 * OWB - 1.0737641661"
      End Select
    Else
      Select Case firstRegion
        Case GlobalModule.FirstRegionKeys.NorthAmerica
          formula = "2.0195655435E-5 * ODB^3 - 3.1674702664E-3 * ODB^2 + 1.4444044778E-1 * ODB - 1.0403760135"
        Case Else
          formula = "1.1875675938E-4 * ODB^3 - 4.0257420139E-3 * ODB^2 + 7.1402172303E-3 * ODB + 1.0000000000"
      End Select
    End If

    GetFormulaFreshAir = True
  End Function
  ''' <summary>
  ''' Values of a record's Ftype that select the branch in GetFactor and GetFormula; any other value
  ''' ends in Case Else with a False result.
  ''' </summary>
  Public Enum Ftype
    ''' <summary>
    ''' Coefficients Factor1 to Factor7 for powers 6 down to 0 of param.
    ''' </summary>
    Poly = 1
    ''' <summary>
    ''' a * e^(b*param) + c, from Factor1 to Factor3.
    ''' </summary>
    [Exp] = 2
    ''' <summary>
    ''' a * ln(param) + b, from Factor1 and Factor2.
    ''' </summary>
    Log = 3
    ''' <summary>
    ''' a * param^b + c, from Factor1 to Factor3.
    ''' </summary>
    Power = 4
    ''' <summary>
    ''' The record's FormulaText is evaluated by FormulaParser.EVal with up to three parameters.
    ''' </summary>
    Direct = 5
    ''' <summary>
    ''' パイプ長相当長補正
    ''' </summary>
    PipeH1 = 6
    ''' <summary>
    ''' Like PipeH1, but with param2 * param3 as the squared value; no record coefficients are used.
    ''' </summary>
    PipeH2 = 7
    ''' <summary>
    ''' Uses Factor1 to Factor5 together with both param and param2.
    ''' </summary>
    Divercity1 = 8
    ''' <summary>
    ''' Uses Factor1 and Factor2 with param2 only.
    ''' </summary>
    Divercity2 = 9
  End Enum
End Class
