Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

''' <summary>
''' 定義ファイルの初期値と、clsPdfDef が呼ぶ文字列・座標の補助関数。
''' ThatsNull, ThatsNullNum, GetLenB, CarefulLeftB は 001 mdlProc、ShowError, DeleteDoubleSpace,
''' GetNumInText は 002 のものを使う。
''' </summary>
Module mdlPdfProc

    Friend gbInitValueAnalyzeAsGrid As Boolean      '定義 OPTION ANALYZEASGRID: ページを表として解析する
    Friend gbInitValuePreCheckRangeBody As Boolean  '定義 OPTION PRECHECKRANGEBODY: 鏡と明細の両方の範囲にある文字は明細
    Friend glAnalyzePageBegin As Integer            '定義 OPTION ANALYZEPAGE 開始 終了 (ISANALYZEPAGE の範囲、両端を含む)
    Friend glAnalyzePageEnd As Integer

    '改行(CR, LF)をすべて取り除く
    Friend Function DeleteCrLf(ByVal sText As String) As String
        Return ThatsNull(sText).Replace(vbCr, "").Replace(vbLf, "")
    End Function

    '前後の空白(半角・全角)と改行を取り除く
    Friend Function TrimSpCrLf(ByVal sText As String) As String
        Return ThatsNull(sText).Trim(" "c, "　"c, ControlChars.Cr, ControlChars.Lf, ControlChars.Tab)
    End Function

    '改行(CrLf)の数 (2行の文字なら1)
    Friend Function GetLineCnt(ByVal sText As String) As Integer
        Return UBound(Split(ThatsNull(sText), vbCrLf))
    End Function

    '左から n 文字を取り除く
    Friend Function CutLeftStr(ByVal sText As String, ByVal lLen As Integer) As String
        ' Mid counts from 1, so the start is lLen + 1: "abcdef" with lLen 3 gives "def". An lLen
        ' at or past the length gives an empty string, and a negative lLen makes Mid raise an
        ' error.
        Return Mid(ThatsNull(sText), lLen + 1)
    End Function

    '点(x, y)が範囲(x1, y1)-(x2, y2)の中にあるか(両端を含む)。-999 の境界は制限なし
    Friend Function GetInArea(ByVal cX As Decimal, ByVal cY As Decimal, ByVal cX1 As Decimal, ByVal cY1 As Decimal, _
                              ByVal cX2 As Decimal, ByVal cY2 As Decimal) As Boolean
        ' Each bound is tested on its own, so -999 frees only that side. A point exactly on an
        ' edge passes because the tests are strict. For example, (5, 0) lies inside (-999, 0)-(10,
        ' 10).
        If cX1 <> -999 AndAlso cX < cX1 Then Return False
        If cY1 <> -999 AndAlso cY < cY1 Then Return False
        If cX2 <> -999 AndAlso cX > cX2 Then Return False
        If cY2 <> -999 AndAlso cY > cY2 Then Return False
        Return True
    End Function

    '小さいほう。-999(未設定)は無視する
    Friend Function GetMinNum(ByVal cNum1 As Decimal, ByVal cNum2 As Decimal) As Decimal
        ' When both values are -999 the result is still -999. For example, (-999, 7) gives 7 and
        ' (3, 7) gives 3.
        If cNum1 = -999 Then Return cNum2
        If cNum2 = -999 Then Return cNum1
        Return Math.Min(cNum1, cNum2)
    End Function

    '相対座標 "x1,y1,x2,y2" を基点(-999 は 0)と Y の加算値でページ座標にする
    Friend Function GetSoutaiXYToZettaiXY(ByVal sXY As String, ByVal cBaseX As Decimal, ByVal cBaseY As Decimal, _
                                          ByVal cAddY As Decimal) As String
        ' Even positions are X and odd positions are Y, so the string is read as pairs; an odd
        ' count leaves the last value as an X. For example, "10,20,30,40" with base (100, 200) and
        ' cAddY 5 gives "110,225,130,245".
        Dim sD() As String = Split(ThatsNull(sXY), ",")
        If cBaseX = -999 Then cBaseX = 0
        If cBaseY = -999 Then cBaseY = 0
        For i As Integer = 0 To UBound(sD)
            If i Mod 2 = 0 Then
                sD(i) = CStr(ThatsNullNum(sD(i)) + cBaseX)
            Else
                sD(i) = CStr(ThatsNullNum(sD(i)) + cBaseY + cAddY)
            End If
        Next
        Return Join(sD, ",")
    End Function

    Friend Function ReplaceText(ByVal sText As String, ByVal sFind As String, ByVal sReplace As String) As String
        ' The VB Replace compares case-sensitively under the default Option Compare. An empty
        ' sFind returns the text unchanged.
        Return Replace(ThatsNull(sText), ThatsNull(sFind), ThatsNull(sReplace))
    End Function

    '正規表現 sPattern を探す。lGroup が 0 なら見つかったか(True/False)、1 以上ならその組の文字
    Friend Function RegFind(ByVal sText As String, ByVal sPattern As String, ByVal lGroup As Integer) As Object
        ' The result is a Boolean when lGroup is 0 and a String otherwise, so each caller must
        ' match lGroup to the type it expects. An invalid pattern raises an error from Regex.
        Dim m As Match = Regex.Match(ThatsNull(sText), ThatsNull(sPattern))
        If lGroup = 0 Then Return m.Success
        If Not m.Success Then Return ""
        Return m.Groups(lGroup).Value
    End Function

    'sBegin から次の sEnd まで(両方を含む)を取り除く
    Friend Function DeleteRange(ByVal sText As String, ByVal sBegin As String, ByVal sEnd As String) As String
        ' InStr is 1-based and returns 0 when nothing is found. An empty sBegin would match at
        ' position 1, which is why it is rejected on the next line.
        Dim lBegin As Integer = InStr(ThatsNull(sText), ThatsNull(sBegin))
        If lBegin = 0 OrElse ThatsNull(sBegin) = "" Then Return sText
        ' The search for sEnd starts after sBegin, so markers that share characters do not end
        ' inside sBegin. For example, "a[x]b" with "[" and "]" gives lBegin 2 and lEnd 4, so the
        ' result is "a" & "b" = "ab". Only the first range is removed.
        Dim lEnd As Integer = InStr(lBegin + Len(sBegin), sText, ThatsNull(sEnd))
        If lEnd = 0 OrElse ThatsNull(sEnd) = "" Then Return sText
        Return Left(sText, lBegin - 1) & Mid(sText, lEnd + Len(sEnd))
    End Function

    '空白(半角・全角)をすべて取り除く
    Friend Function ATrim(ByVal sText As String) As String
        Return ThatsNull(sText).Replace(" ", "").Replace("　", "")
    End Function

    '先頭の空白(半角・全角)の数
    Friend Function GetLeftSpaceCnt(ByVal sText As String) As Integer
        Return Len(ThatsNull(sText)) - Len(ThatsNull(sText).TrimStart(" "c, "　"c))
    End Function

    '末尾の空白(半角・全角)の数
    Friend Function GetRightSpaceCnt(ByVal sText As String) As Integer
        Return Len(ThatsNull(sText)) - Len(ThatsNull(sText).TrimEnd(" "c, "　"c))
    End Function

    '最後の行
    Friend Function GetLastTextLine(ByVal sText As String) As String
        ' Only CrLf pairs split lines. Text without one is returned whole.
        Dim sLine() As String = Split(ThatsNull(sText), vbCrLf)
        Return sLine(UBound(sLine))
    End Function

    '最初の行
    Friend Function GetFirstTextLine(ByVal sText As String) As String
        Return Split(ThatsNull(sText), vbCrLf)(0)
    End Function

End Module
