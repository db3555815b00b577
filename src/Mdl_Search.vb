''' <summary>
''' Holds lookup helpers: binary searches over an ascending string array (exact or upper-cased), an
''' integer array and the Str_FolderName field of two folder-info structures, plus a matcher for
''' patterns with ? and *. Every binary search runs the same loop over a half-open range that starts
''' as 0 to Length, takes the midpoint rounded down, and on a hit walks left over equal neighbours,
''' so it returns the lowest matching index or -1. The caller must pass an array already sorted
''' ascending under the same comparison the search uses. The helpers share no state, and each
''' swallows exceptions, reporting -1 or False instead. SearchTreeViewApplicationFolder first passes
''' its key through CheckAndSetLastMark and searches with the result.
''' </summary>
Module Mdl_Search
#Region "文字列を二分検索するメソッド群"

  ''' ----------------------------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''  文字列を二分検索するメソッド
  ''' </summary>
  ''' <param name="StrRef_Source"></param>
  ''' <param name="StrVal_SerachString">検索する文字列</param>
  ''' <returns>該当するインデックス（見つからなかった場合は-1で返してきます）</returns>
  ''' <remarks>検索する文字列は、大文字、小文字を区別します</remarks>
  ''' ----------------------------------------------------------------------------------------------------------------------------------------
  Public Function SearchString(ByRef StrRef_Source() As String, ByVal StrVal_SerachString As String) As Integer

    ''検索に使用するインデックス（最初は-1をセットしておきます）
    Dim IntRet_SelectIndex As Integer = -1
    ''検索範囲の最低インデックス、最高インデックス
    Dim IntLcl_SearchMinIndex, IntLcl_SearchMaxIndex As Integer

    ''検索処理中のインデックスと値
    Dim IntLcl_InDexNo, IntLcl_BufferIndex As Integer

    ''検索処理完了フラグ
    Dim BlnLcl_SearchEndFlg As Boolean
    ' The empty Catch turns any exception into the -1 result. A zero-length array fails on the
    ' first index of element 0, and a Nothing key or element fails on ToString. Both = and < on
    ' strings follow the project's Option Compare setting, so the array must be sorted in that
    ' same order. Example with five elements and the key at index 3: min 0, max 5, mid 2, the key
    ' is greater so min becomes 2, then mid = 2 + (3 \ 2) = 3 matches.
    Try
      ''ソースが設定されていれば
      If (StrRef_Source Is Nothing) = False Then
        ''検索開始インデックスの初期化
        IntLcl_SearchMinIndex = 0

        ''初期の検索範囲の最高インデックス
        IntLcl_SearchMaxIndex = StrRef_Source.Length

        ''検索範囲の最高値から最低値を引いて、検索範囲の最高インデックスを
        ''今の検索値に足したものが 検索開始インデックスですが
        ''設定後から検索するので この段階での インデックスは 0 が設定された状態で
        ''検索が開始されます
        IntLcl_InDexNo = 0
        ''検索バッファ変数を初期化
        IntLcl_BufferIndex = 0
        ''検索完了フラグを初期化します
        BlnLcl_SearchEndFlg = False
        ''検索処理のDo LOOPの開始位置
        Do
          ''二分法
          ''まず、事前に作成しているキーワード配列の中心の要素を検索キーにします
          ''検索結果から考える すべてのパターンを想定した処理を作成すると
          ''以下のような処理の流れになります
          '' (1) 検索キーと要素の中心値が同じであれば、重複を考慮した処理を行う
          '' (2) 検索キーと要素の中心値が違っていればさらに2パターン考えられる
          ''   (2)-1　配列最後(IntMaxIndex)まで値が小さい場合、要素の中心が次の
          ''　　　 検索開始となるため　IntStartIndex　の値を更新します
          ''   (2)-2　配列の最後(IntMaxIndex)まで値が大きい場合、要素の中心が次の
          ''      検索対象の最後の要素となるため、IntMaxIndex　を更新します
          ''   (1)　(2)-1 (2)-2の結果から判断するロジック
          ''     検索キーの値と要素の中心値が合っていれば、(1) のロジック
          ''     検索キーの値が配列の最小値と同じならば(2)-1のロジック
          ''     検索キー最小値より大きければ、次の検査へ
          ''     検索キーの値が最大値より小さくなった場合、(2)-2 のロジック
          ''     検索キーの値がその条件に当てはまらない場合は、検索値がなかったという 事になります
          ''      (1)で処理が本来なら、完了後抜けなければならない所を完了フラグで対応します
          ''    (2)-1,(2)-2 で処理が完了した後完了フラグを立てるのは、少しでも早く処理を
          ''    抜けるための処理です。上記条件を満たさない場合は　Do LOOP の一番上から
          ''    処理を繰り返します

          ''中心の要素を求めます
          ''不完全数列のため、最大インデックスと最小インデックスからの距離を出し、
          ''それを半分にして、左の余りを1足して、1足して左に合わせているという事です
          ''これにより偶数数列だった場合、左に大きさの中心値をずらします
          IntLcl_BufferIndex = IntLcl_SearchMinIndex + ((IntLcl_SearchMaxIndex - IntLcl_SearchMinIndex) \ 2)
          ''検索キーと要素の中心値が同じであれば
          If StrVal_SerachString.ToString = StrRef_Source(IntLcl_BufferIndex).ToString Then
            ''現在の複数の重複した検索キーの最小数のインデックスを
            ''選択インデックスにセットします
            IntRet_SelectIndex = IntLcl_BufferIndex
            ''一つ下の要素が重複する要素なので、次に検査する
            ''インデックスに現在のインデックスから１引いたものを加算します
            IntLcl_InDexNo = IntLcl_BufferIndex - 1
            ''重ならない場所まで繰り返し処理を行います
            Do While IntLcl_InDexNo >= 0
              ''検索キーと要素の中心値が同じであれば
              If StrVal_SerachString.ToString = StrRef_Source(IntLcl_InDexNo).ToString Then
                ''選択インデックスに現在のインデックスをセットします
                IntRet_SelectIndex = IntLcl_InDexNo
              Else
                ''要素の中心と検索キーは同じだが、配列の最小値を中心に
                ''持ってきていない為、誤差が生じるため。その補正をかけます
                Exit Do
              End If
              ' The leftward walk moves one step at a time from the hit and stops at index 0 or at
              ' the first unequal element. The array is sorted, so every duplicate lies next to
              ' the hit. For {"a","b","b","b","c"} and key "b", mid 2 hits, index 1 also matches,
              ' and index 0 stops the walk, so the result is 1.
              IntLcl_InDexNo = IntLcl_InDexNo - 1
            Loop
            ''検索処理の完了フラグを立てます
            BlnLcl_SearchEndFlg = True
          Else

            ''同じでない場合、配列の最後までチェックされたかを確認します
            If IntLcl_BufferIndex = IntLcl_SearchMinIndex Then
              ''終了フラグを立てます
              BlnLcl_SearchEndFlg = True
              ' Min only ever moves to mid, never past it, so the range narrows until max - min is
              ' at most 1. At that point mid equals min, and that single candidate has just
              ' failed. Leaving here keeps the loop from repeating the same mid forever.
              Exit Do
            End If
            ''検索キーの値が配列の最小値と変わらなくなった場合
            ''今の検索値の場所に配列上の最小インデックスが設定されます
            ''比較する値が小さくなった場合
            If StrVal_SerachString.ToString() < StrRef_Source(IntLcl_BufferIndex).ToString() Then
              ''検索配置の最大数を今の場所に設定します
              ''要素の中心と検索キーは同じだが、配列の最小値を中心に
              ''持ってきていないため、誤差が生じるため。その補正をかけます
              IntLcl_SearchMaxIndex = IntLcl_BufferIndex
            Else
              ''検索の開始位置を更新します
              IntLcl_SearchMinIndex = IntLcl_BufferIndex
            End If
          End If
        Loop Until BlnLcl_SearchEndFlg = True
      End If
    Catch ex As Exception

    End Try
    ' The result is the lowest index equal to the key, or -1 when the key is absent, the array is
    ' Nothing, or an exception occurred.
    Return IntRet_SelectIndex
  End Function
  ''' ----------------------------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''  文字列を二分検索するメソッド
  ''' </summary>
  ''' <param name="StrRef_Source"></param>
  ''' <param name="StrVal_SerachString">検索する文字列</param>
  ''' <returns>該当するインデックス（見つからなかった場合は-1で返してきます）</returns>
  ''' <remarks>検索する文字列は、大文字、小文字を区別しません</remarks>
  ''' ----------------------------------------------------------------------------------------------------------------------------------------
  Public Function SearchStringULCaseEqual(ByRef StrRef_Source() As String, ByVal StrVal_SerachString As String) As Integer

    ''検索に使用するインデックス（最初は-1をセットしておきます）
    Dim IntRet_SelectIndex As Integer = -1
    ''検索範囲の最低インデックス、最高インデックス
    Dim IntLcl_SearchMinIndex, IntLcl_SearchMaxIndex As Integer

    ''検索処理中のインデックスと値
    Dim IntLcl_InDexNo, IntLcl_BufferIndex As Integer

    ''検索処理完了フラグ
    Dim BlnLcl_SearchEndFlg As Boolean
    ' Both sides are upper-cased before every = and < test, so the array must be ascending by its
    ' upper-cased values, not by its raw values. Example: an array sorted ordinally as {"C","b"}
    ' compares as {"C","B"}. Searching "c" takes mid 1, finds "C" > "B", sets min to 1, gets mid 1
    ' again, and returns -1. Empty arrays and Nothing strings end in the empty Catch with -1.
    Try
      ''ソースが設定されていれば
      If (StrRef_Source Is Nothing) = False Then
        ''検索開始インデックスの初期化
        IntLcl_SearchMinIndex = 0

        ''初期の検索範囲の最高インデックス
        IntLcl_SearchMaxIndex = StrRef_Source.Length

        ''検索範囲の最高値から最低値を引いて、検索範囲の最高インデックスを
        ''今の検索値に足したものが 検索開始インデックスですが
        ''設定後から検索するので この段階での インデックスは 0 が設定された状態で
        ''検索が開始されます
        IntLcl_InDexNo = 0
        ''検索バッファ変数を初期化
        IntLcl_BufferIndex = 0
        ''検索完了フラグを初期化します
        BlnLcl_SearchEndFlg = False
        ''検索処理のDo LOOPの開始位置
        Do
          ''二分法
          ''まず、事前に作成しているキーワード配列の中心の要素を検索キーにします
          ''検索結果から考える すべてのパターンを想定した処理を作成すると
          ''以下のような処理の流れになります
          '' (1) 検索キーと要素の中心値が同じであれば、重複を考慮した処理を行う
          '' (2) 検索キーと要素の中心値が違っていればさらに2パターン考えられる
          ''   (2)-1　配列最後(IntMaxIndex)まで値が小さい場合、要素の中心が次の
          ''　　　 検索開始となるため　IntStartIndex　の値を更新します
          ''   (2)-2　配列の最後(IntMaxIndex)まで値が大きい場合、要素の中心が次の
          ''      検索対象の最後の要素となるため、IntMaxIndex　を更新します
          ''   (1)　(2)-1 (2)-2の結果から判断するロジック
          ''     検索キーの値と要素の中心値が合っていれば、(1) のロジック
          ''     検索キーの値が配列の最小値と同じならば(2)-1のロジック
          ''     検索キー最小値より大きければ、次の検査へ
          ''     検索キーの値が最大値より小さくなった場合、(2)-2 のロジック
          ''     検索キーの値がその条件に当てはまらない場合は、検索値がなかったという 事になります
          ''      (1)で処理が本来なら、完了後抜けなければならない所を完了フラグで対応します
          ''    (2)-1,(2)-2 で処理が完了した後完了フラグを立てるのは、少しでも早く処理を
          ''    抜けるための処理です。上記条件を満たさない場合は　Do LOOP の一番上から
          ''    処理を繰り返します

          ''中心の要素を求めます
          ''不完全数列のため、最大インデックスと最小インデックスからの距離を出し、
          ''それを半分にして、左の余りを1足して、1足して左に合わせているという事です
          ''これにより偶数数列だった場合、左に大きさの中心値をずらします
          IntLcl_BufferIndex = IntLcl_SearchMinIndex + ((IntLcl_SearchMaxIndex - IntLcl_SearchMinIndex) \ 2)
          ''検索キーと要素の中心値が同じであれば
          If StrVal_SerachString.ToString.ToUpper = StrRef_Source(IntLcl_BufferIndex).ToString.ToUpper Then
            ''現在の複数の重複した検索キーの最小数のインデックスを
            ''選択インデックスにセットします
            IntRet_SelectIndex = IntLcl_BufferIndex
            ''一つ下の要素が重複する要素なので、次に検査する
            ''インデックスに現在のインデックスから１引いたものを加算します
            IntLcl_InDexNo = IntLcl_BufferIndex - 1
            ''重ならない場所まで繰り返し処理を行います
            Do While IntLcl_InDexNo >= 0
              ''検索キーと要素の中心値が同じであれば
              If StrVal_SerachString.ToString.ToUpper = StrRef_Source(IntLcl_InDexNo).ToString.ToUpper Then
                ''選択インデックスに現在のインデックスをセットします
                IntRet_SelectIndex = IntLcl_InDexNo
              Else
                ''要素の中心と検索キーは同じだが、配列の最小値を中心に
                ''持ってきていない為、誤差が生じるため。その補正をかけます
                Exit Do
              End If
              ' This walk applies the same upper-cased equality, so entries that differ only in
              ' case count as duplicates, and the lowest of them is returned.
              IntLcl_InDexNo = IntLcl_InDexNo - 1
            Loop
            ''検索処理の完了フラグを立てます
            BlnLcl_SearchEndFlg = True
          Else

            ''同じでない場合、配列の最後までチェックされたかを確認します
            If IntLcl_BufferIndex = IntLcl_SearchMinIndex Then
              ''終了フラグを立てます
              BlnLcl_SearchEndFlg = True
              ' The range has shrunk to one element that failed the upper-cased test, so the key
              ' is reported as not found.
              Exit Do
            End If
            ''検索キーの値が配列の最小値と変わらなくなった場合
            ''今の検索値の場所に配列上の最小インデックスが設定されます
            ''比較する値が小さくなった場合
            If StrVal_SerachString.ToString.ToUpper() < StrRef_Source(IntLcl_BufferIndex).ToString().ToUpper() Then
              ''検索配置の最大数を今の場所に設定します
              ''要素の中心と検索キーは同じだが、配列の最小値を中心に
              ''持ってきていないため、誤差が生じるため。その補正をかけます
              IntLcl_SearchMaxIndex = IntLcl_BufferIndex
            Else
              ''検索の開始位置を更新します
              IntLcl_SearchMinIndex = IntLcl_BufferIndex
            End If
          End If
        Loop Until BlnLcl_SearchEndFlg = True
      End If
    Catch ex As Exception

    End Try
    ' The index refers to the caller's array as given. The upper-casing only affects the
    ' comparisons and never changes the stored strings.
    Return IntRet_SelectIndex
  End Function
  ''' ----------------------------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  ''' 　数値の二分検索を行うメソッド
  ''' </summary>
  ''' <param name="IntRef_Source">検索元の数値の配列（必ず昇順に整列済みであること）</param>
  ''' <param name="IntVal_SerachNo">検索番号</param>
  ''' <returns>見つかった位置（見つからなかった場合は-1で返してきます）</returns>
  ''' <remarks></remarks>
  ''' ----------------------------------------------------------------------------------------------------------------------------------------
  Public Function SearchInteger(ByRef IntRef_Source() As Integer, ByVal IntVal_SerachNo As Integer) As Integer
    ''検索に使用するインデックス（最初は-1をセットしておきます）
    Dim IntRet_SelectIndex As Integer = -1
    ''検索範囲の最低インデックス、最高インデックス
    Dim IntLcl_SearchMinIndex, IntLcl_SearchMaxIndex As Integer

    ''検索処理中のインデックスと値
    Dim IntLcl_InDexNo, IntLcl_BufferIndex As Integer

    ''検索処理完了フラグ
    Dim BlnLcl_SearchEndFlg As Boolean
    ' Integer keys cannot be Nothing, so the only failure the Catch absorbs here is an empty
    ' array's index of element 0. Duplicates example: for {1,3,3,3,7} and key 3, min 0 and max 5
    ' give mid 2, which hits. The walk accepts index 1, stops at index 0 (value 1), and returns 1.
    Try
      ''ソースが設定されていれば
      If (IntRef_Source Is Nothing) = False Then
        ''検索開始インデックスの初期化
        IntLcl_SearchMinIndex = 0

        ''初期の検索範囲の最高インデックス
        IntLcl_SearchMaxIndex = IntRef_Source.Length

        ''検索範囲の最高値から最低値を引いて、検索範囲の最高インデックスを
        ''今の検索値に足したものが 検索開始インデックスですが
        ''設定後から検索するので この段階での インデックスは 0 が設定された状態で
        ''検索が開始されます
        IntLcl_InDexNo = 0
        ''検索バッファ変数を初期化
        IntLcl_BufferIndex = 0
        ''検索完了フラグを初期化します
        BlnLcl_SearchEndFlg = False
        ''検索処理のDo LOOPの開始位置
        Do
          ''二分法
          ''まず、事前に作成しているキーワード配列の中心の要素を検索キーにします
          ''検索結果から考える すべてのパターンを想定した処理を作成すると
          ''以下のような処理の流れになります
          '' (1) 検索キーと要素の中心値が同じであれば、重複を考慮した処理を行う
          '' (2) 検索キーと要素の中心値が違っていればさらに2パターン考えられる
          ''   (2)-1　配列最後(IntMaxIndex)まで値が小さい場合、要素の中心が次の
          ''　　　 検索開始となるため　IntStartIndex　の値を更新します
          ''   (2)-2　配列の最後(IntMaxIndex)まで値が大きい場合、要素の中心が次の
          ''      検索対象の最後の要素となるため、IntMaxIndex　を更新します
          ''   (1)　(2)-1 (2)-2の結果から判断するロジック
          ''     検索キーの値と要素の中心値が合っていれば、(1) のロジック
          ''     検索キーの値が配列の最小値と同じならば(2)-1のロジック
          ''     検索キー最小値より大きければ、次の検査へ
          ''     検索キーの値が最大値より小さくなった場合、(2)-2 のロジック
          ''     検索キーの値がその条件に当てはまらない場合は、検索値がなかったという 事になります
          ''      (1)で処理が本来なら、完了後抜けなければならない所を完了フラグで対応します
          ''    (2)-1,(2)-2 で処理が完了した後完了フラグを立てるのは、少しでも早く処理を
          ''    抜けるための処理です。上記条件を満たさない場合は　Do LOOP の一番上から
          ''    処理を繰り返します

          ''中心の要素を求めます
          ''不完全数列のため、最大インデックスと最小インデックスからの距離を出し、
          ''それを半分にして、左の余りを1足して、1足して左に合わせているという事です
          ''これにより偶数数列だった場合、左に大きさの中心値をずらします
          IntLcl_BufferIndex = IntLcl_SearchMinIndex + ((IntLcl_SearchMaxIndex - IntLcl_SearchMinIndex) \ 2)
          ''検索キーと要素の中心値が同じであれば
          If IntVal_SerachNo = IntRef_Source(IntLcl_BufferIndex) Then
            ''現在の複数の重複した検索キーの最小数のインデックスを
            ''選択インデックスにセットします
            IntRet_SelectIndex = IntLcl_BufferIndex
            ''一つ下の要素が重複する要素なので、次に検査する
            ''インデックスに現在のインデックスから１引いたものを加算します
            IntLcl_InDexNo = IntLcl_BufferIndex - 1
            ''重ならない場所まで繰り返し処理を行います
            Do While IntLcl_InDexNo >= 0
              ''検索キーと要素の中心値が同じであれば
              If IntVal_SerachNo = IntRef_Source(IntLcl_InDexNo) Then
                ''選択インデックスに現在のインデックスをセットします
                IntRet_SelectIndex = IntLcl_InDexNo
              Else
                ''要素の中心と検索キーは同じだが、配列の最小値を中心に
                ''持ってきていない為、誤差が生じるため。その補正をかけます
                Exit Do
              End If
              ' The downward step bound is 0, so the walk never indexes below the array's start.
              IntLcl_InDexNo = IntLcl_InDexNo - 1
            Loop
            ''検索処理の完了フラグを立てます
            BlnLcl_SearchEndFlg = True
          Else

            ''同じでない場合、配列の最後までチェックされたかを確認します
            If IntLcl_BufferIndex = IntLcl_SearchMinIndex Then
              ''終了フラグを立てます
              BlnLcl_SearchEndFlg = True
              ' With max - min at 1, the element at min was the last untested candidate, and it
              ' differs from the key.
              Exit Do
            End If
            ''検索キーの値が配列の最小値と変わらなくなった場合
            ''今の検索値の場所に配列上の最小インデックスが設定されます
            ''比較する値が小さくなった場合
            If IntVal_SerachNo < IntRef_Source(IntLcl_BufferIndex) Then
              ''検索配置の最大数を今の場所に設定します
              ''要素の中心と検索キーは同じだが、配列の最小値を中心に
              ''持ってきていないため、誤差が生じるため。その補正をかけます
              IntLcl_SearchMaxIndex = IntLcl_BufferIndex
            Else
              ''検索の開始位置を更新します
              IntLcl_SearchMinIndex = IntLcl_BufferIndex
            End If
          End If
        Loop Until BlnLcl_SearchEndFlg = True
      End If
    Catch ex As Exception

    End Try
    ' The value is -1 unless an element equal to IntVal_SerachNo was found.
    Return IntRet_SelectIndex
  End Function
#End Region
  ''' ------------------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''  ワイルドカード検索で文字列が設定されているかを調べます
  ''' </summary>
  ''' <param name="StrVal_SourceString">検索元の文字列</param>
  ''' <param name="StrVal_SearchString">検索文字列</param>
  ''' <param name="IntRef_StartPoint">見つかった開始位置</param>
  ''' <param name="IntRef_EndPoint">検索終了位置</param>
  ''' <param name="IntVal_SearchStartPoint">開始位置（デフォルトは０:左端から検索開始）</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  ''' ------------------------------------------------------------------------------------------------------------------------------
  Friend Function SearchWcString(ByVal StrVal_SourceString As String,
                                 ByVal StrVal_SearchString As String,
                                 ByRef IntRef_StartPoint As Integer,
                                 ByRef IntRef_EndPoint As Integer,
                                 Optional ByVal IntVal_SearchStartPoint As Integer = 0,
                                 Optional ByVal BlnVal_LageSmallStringEqual As Boolean = False) As Boolean
    ''戻り値をセットする変数
    Dim BlnRet_Find As Boolean = False
    ' The empty Catch makes any exception return False, and in that case IntRef_StartPoint and
    ' IntRef_EndPoint keep whatever values the caller passed in. On every failed path the two
    ' ByRef outputs are left untouched. They are written only when a full pattern match succeeds.
    Try
      ''一時保管変数
      Dim StrLcl_Source As String
      ' A working copy of the pattern that is later collapsed and possibly upper-cased. Strings
      ' are immutable, so the caller's argument is not affected.
      Dim StrLcl_SerachString As String
      ''検索文字列長
      Dim IntLcl_SourceLength As Integer

      ''一つの？、*を１つの文字列として、複合した文字列を解釈し、配列に
      ''セットするための変数
      Dim IntLcl_SrcIndex As Integer
      Dim StrLcl_ChkStr As String
      Dim StrLcl_BuffeString As String
      ' The token list. It stays Nothing until the first token is added, then grows one slot at a
      ' time through ReDim Preserve. A non-empty pattern always yields at least one token.
      Dim StrLcl_SplitString() As String
      Dim IntLcl_SplitStringIndex As Integer
      ''マッチポイント（見つけた位置の開始位置
      Dim IntLcl_MatchPoint As Integer
      ''検索中の文字列のポイント
      Dim IntLcl_SearchPoint As Integer
      ''同じ文字列が続く間キャンセルする処理内で使用される変数
      Dim IntLcl_OldSearchPoint As Integer
      ''検索のループを抜ける処理で使用されるフラグ
      Dim BlnLcl_Find As Boolean
      ''一個目の条件の開始位置を仮決定
      ''無ければ-1
      Dim IntLcl_KariStartPoint As Integer
      ' Holds the String.IndexOf result for a literal token: its position, or -1 when the literal
      ' is absent from the current search point onward.
      Dim IntLcl_Find As Integer
      ''検索バッファ用の変数
      Dim IntLcl_Index As Integer
      ' The index of the token being matched within the current pass. The value 0 marks the first
      ' token, whose position fixes the reported start.
      Dim IntLcl_EndIndex As Integer
      Dim StrLcl_SerachItem As String
      ' Starts each pass as True and is cleared by any token that fails. If it is still True after
      ' the token loop, every token matched in this pass.
      Dim BlnLcl_SearchAnyChar As Boolean
      ' Matches exactly one character at the current search point.
      Const C_StrVal_SearchOneAnyChar As String = "?"
      ' Consumes nothing by itself. The skip comes from the next literal token's forward IndexOf.
      Const C_StrVal_SearchSomeAnyChar As String = "*"
      ' This Do ... Loop While False body runs once. The Exit Do lines below serve as early
      ' returns for Nothing or empty inputs, which leave the result False.
      Do
        ''文字列がなしの場合
        If StrVal_SourceString Is Nothing = True Then Exit Do
        ''文字列の長さが０なら
        If StrVal_SourceString.Length = 0 Then Exit Do
        ''検索文字列がなの場合
        If StrVal_SearchString Is Nothing = True Then Exit Do
        ''検索文字列の長さが０なら
        If StrVal_SearchString.Length = 0 Then Exit Do

        ''文字列をセットします
        StrLcl_Source = StrVal_SourceString
        ''文字列の長さを取得します
        IntLcl_SourceLength = StrLcl_Source.Length
        ''検索文字列をセットします
        StrLcl_SerachString = StrVal_SearchString

        ''分離した文字列の一時配列
        StrLcl_SplitString = Nothing
        ''配列のインデックスの初期化
        IntLcl_SplitStringIndex = 0

        ' Accumulates consecutive non-wildcard characters until a wildcard or the end of the
        ' pattern flushes them as one literal token.
        StrLcl_BuffeString = ""
        ' Each Replace removes only non-overlapping pairs, so the loop repeats until the length
        ' stops changing. For example, "a***b" becomes "a**b", then "a*b", then stays the same,
        ' and the loop exits. Only * runs are collapsed; "??" still requires two characters.
        Do While True
          ''キーワードの長さをセットする
          IntLcl_Index = StrLcl_SerachString.Length
          ''同じワイルドカードが複数続いた場合　今回は仮で２つ以上ならとしておきます
          StrLcl_SerachString = StrLcl_SerachString.Replace("**", "*")
          ''文字列の長さを求めた時と同じ長さであれば”**”が含まれていない為
          If StrLcl_SerachString.Length = IntLcl_Index Then
            ''削除処理は終了です
            Exit Do
          End If
        Loop
        ''キーを検索するための変数をセットする
        If BlnVal_LageSmallStringEqual = True Then
          ''文字列を大文字に変換
          StrLcl_Source = StrLcl_Source.ToUpper()
          ''キーワードを大文字に変換
          StrLcl_SerachString = StrLcl_SerachString.ToUpper
        End If
        ''キーワードを一字ずつ取り出して
        ''その文字に　？、＊以外で該当すればなしでなければ
        ''ない場合は、追加します？、＊の一つ手前の文字列を入れた後
        ''？、＊は個別に配列に入れます

        For IntLcl_SrcIndex = 0 To StrLcl_SerachString.Length - 1
          ' The pattern is scanned one character at a time, after collapsing and any upper-casing,
          ' so the tokens match the form of the source they are compared against.
          StrLcl_ChkStr = StrLcl_SerachString.Substring(IntLcl_SrcIndex, 1)

          Select Case StrLcl_ChkStr
            ' A wildcard first flushes any buffered literal as its own token, then becomes a
            ' separate one-character token. For example, "ab*c?" becomes {"ab","*","c","?"}.
            Case C_StrVal_SearchSomeAnyChar, C_StrVal_SearchOneAnyChar
              If (StrLcl_BuffeString = "") = False Then
                ReDim Preserve StrLcl_SplitString(IntLcl_SplitStringIndex)
                StrLcl_SplitString(IntLcl_SplitStringIndex) = StrLcl_BuffeString
                IntLcl_SplitStringIndex = IntLcl_SplitStringIndex + 1
              End If
              ReDim Preserve StrLcl_SplitString(IntLcl_SplitStringIndex)
              StrLcl_SplitString(IntLcl_SplitStringIndex) = StrLcl_ChkStr
              IntLcl_SplitStringIndex = IntLcl_SplitStringIndex + 1
              ' Clearing the buffer after a wildcard keeps text on either side of it in separate
              ' literal tokens.
              StrLcl_BuffeString = ""
            Case Else
              ' Ordinary characters, including the other wildcard's neighbours, extend the pending
              ' literal.
              StrLcl_BuffeString = StrLcl_BuffeString & StrLcl_ChkStr
          End Select
        Next IntLcl_SrcIndex

        ''？、＊以外の文字が残っていた場合
        If (StrLcl_BuffeString = "") = False Then
          ' A literal at the very end of the pattern has no wildcard after it to trigger a flush,
          ' so it is added here.
          ReDim Preserve StrLcl_SplitString(IntLcl_SplitStringIndex)
          StrLcl_SplitString(IntLcl_SplitStringIndex) = StrLcl_BuffeString
          IntLcl_SplitStringIndex = IntLcl_SplitStringIndex + 1
        End If

        ''検索文字列ポイントの初期化
        IntLcl_SearchPoint = IntVal_SearchStartPoint
        ''今回見つけたポイントの初期化
        IntLcl_MatchPoint = 0
        ''発見フラグの初期化
        BlnLcl_Find = False
        ''重複しているポイントの初期化
        IntLcl_OldSearchPoint = 0
        ''文字列を変数するループを開始
        ''検索文字列
        While True
          ''前後検索フラグ初期値は YES
          BlnLcl_SearchAnyChar = True

          ' The start is reset on every pass and set only when the first token succeeds in that
          ' pass. A successful pass therefore always reports a start from that same pass.
          IntLcl_KariStartPoint = 0
          ' Records where this pass began, so the code after the token loop can tell whether the
          ' pass advanced at all.
          IntLcl_OldSearchPoint = IntLcl_SearchPoint
          ' Because SearchPoint grows every pass, it moves past the source's last position, and
          ' this is where a pattern that never fully matched ends, leaving the result False.
          If IntLcl_SearchPoint > IntLcl_SourceLength - 1 Then Exit While
          ' Tokens are consumed left to right. Each successful "?" or literal moves
          ' IntLcl_SearchPoint forward, and the next token starts from there.
          For IntLcl_EndIndex = 0 To StrLcl_SplitString.Length - 1

            StrLcl_SerachItem = StrLcl_SplitString(IntLcl_EndIndex)
            ''中で何かのループ内で見つかった場合は検索ループを抜ける処理を行う
            Select Case StrLcl_SerachItem
              ' The test passes while a character exists at the search point, that is, while the
              ' point is below the source length.
              Case C_StrVal_SearchOneAnyChar ''？でかつ最後の一文字じゃないかつ
                If IntLcl_SourceLength >= (IntLcl_SearchPoint + 1) Then
                  If IntLcl_EndIndex = 0 Then IntLcl_KariStartPoint = IntLcl_SearchPoint
                  ' MatchPoint records the index of the matched character itself, not the position
                  ' after it. Example: "ab?" on "abc" ends with EndPoint 2, while the literal
                  ' pattern "abc" on the same source ends with EndPoint 3.
                  IntLcl_MatchPoint = IntLcl_SearchPoint
                  ''次の検索ポイントへ移動します
                  IntLcl_SearchPoint = IntLcl_SearchPoint + 1
                Else
                  ''最後の文字以降に１文字は無理
                  BlnLcl_Find = True
                  ' The search point never decreases, so if a "?" has run past the end, no later
                  ' pass could supply that character. Setting BlnLcl_Find ends the whole search
                  ' with False.
                  BlnLcl_SearchAnyChar = False
                  Exit For
                End If

              ' A leading * only fixes the start at the current point. A trailing * adds nothing,
              ' so EndPoint stays at the previous token's end.
              Case C_StrVal_SearchSomeAnyChar
                ''もしも＊が先頭なら前方検索のために開始位置を０にする
                If IntLcl_EndIndex = 0 Then IntLcl_KariStartPoint = IntLcl_SearchPoint

              ' String.IndexOf(String, Integer) uses a culture-sensitive comparison and looks
              ' anywhere at or after the search point. A literal can therefore be found some
              ' distance ahead, whether or not a * precedes it.
              Case Else
                ''存在する文字数を見つける(StringくらすIndexOf)
                IntLcl_Find = StrLcl_Source.IndexOf(StrLcl_SplitString(IntLcl_EndIndex), IntLcl_SearchPoint)
                ' If the literal is missing, it is missing from every later start point too. When
                ' it is the first token, the search gives up; otherwise another pass is tried from
                ' the advanced point.
                If IntLcl_Find = -1 Then
                  ''見つかる文字がない場合
                  ''最初に見つかる文字列は頭でない場合は前後検索ジャナインなら
                  If IntLcl_EndIndex = 0 Then BlnLcl_Find = True
                  ' Marks this pass as failed so that the result is not set below.
                  BlnLcl_SearchAnyChar = False
                  ' Leaving the token loop early stops the remaining tokens from running against
                  ' positions this pass never reached.
                  Exit For
                Else
                  ''見つかった場合は開始位置を更新します
                  If IntLcl_EndIndex = 0 Then IntLcl_KariStartPoint = IntLcl_SearchPoint
                  ''今回見つけたポイントをセットします
                  IntLcl_MatchPoint = IntLcl_Find + StrLcl_SplitString(IntLcl_EndIndex).Length
                  ''見つかった文字列の最後から始まる
                  IntLcl_SearchPoint = IntLcl_MatchPoint
                End If
            End Select
          Next IntLcl_EndIndex
          ''一個目が何かのループ内で見つかっていれば抜ける
          If BlnLcl_SearchAnyChar = True Then
            ''すべての条件を満たしているた場合
            BlnRet_Find = True
            ' The start is the search point at which the first token began in this pass, not
            ' necessarily where a leading literal was found. Example: pattern "abc" on "xxabc"
            ' from 0 finds "abc" at 2 but reports Start 0 and End 5.
            IntRef_StartPoint = IntLcl_KariStartPoint
            ' For a final literal, EndPoint is one past its last character. For a final "?", it is
            ' that character's own index.
            IntRef_EndPoint = IntLcl_MatchPoint
            ' The first full match ends the search, so later occurrences are never examined.
            Exit While
          End If
          ''もしも、全てが検索されないでループを抜けていた場合
          ''検索文字終了位置をセットして次の間部から検索するように
          ''初期検索開始位置を変える
          If BlnLcl_Find = True Then Exit While
          ''とにかく前後の変更を行う
          If IntLcl_OldSearchPoint = IntLcl_SearchPoint Then
            ' The bump applies only when a pass made no progress. Otherwise the next pass resumes
            ' where the previous tokens left the point. Example: "ab*cd" on "abxab" makes pass 1
            ' end at 2 and pass 2 end at 5, and the top check then exits with False.
            IntLcl_SearchPoint = IntLcl_SearchPoint + 1
          End If
        End While
        ' The matching loop has finished, successful or not. This leaves the single-pass block so
        ' that the return below reads BlnRet_Find.
        Exit Do
      Loop While False
    Catch ex As Exception

    End Try
    ''戻り値の返却 処理を終了します
    Return BlnRet_Find

  End Function
#Region "TreeViewのフォルダーを検索するメソッド群"
  ''' -------------------------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   TrewViewのフォルダーを検索するメソッド
  ''' </summary>
  ''' <param name="FRef_SelectFileInfo">ファイルフォルダーの全てのデータを収めた変数</param>
  ''' <param name="StrVal_SerachString">検索する文字列</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  ''' -------------------------------------------------------------------------------------------------------------------------------------
  Public Function SearchTreeViewFolder(ByRef FRef_SelectFileInfo As Mdl_FileFolder.TREEVIEW_SELECT_FOLDER_INFO,
                                       ByVal StrVal_SerachString As String) As Integer

    ''検索に使用するインデックス（最初は-1をセットしておきます）
    Dim IntRet_SelectIndex As Integer = -1
    ''検索範囲の最低インデックス、最高インデックス
    Dim IntLcl_SearchMinIndex, IntLcl_SearchMaxIndex As Integer

    ''検索処理中のインデックスと値
    Dim IntLcl_InDexNo, IntLcl_BufferIndex As Integer

    ''検索処理完了フラグ
    Dim BlnLcl_SearchEndFlg As Boolean
    ' The same search is keyed on F_Info(i).Str_FolderName with exact comparison, so F_Info must
    ' be ascending by that field. If F_Info is Nothing, -1 is returned without entering the loop.
    ' An empty F_Info, a Nothing folder name or a Nothing key raises an exception that the Catch
    ' turns into -1.
    Try
      ''ソースが設定されていれば
      If (FRef_SelectFileInfo.F_Info Is Nothing) = False Then
        ''検索開始インデックスの初期化
        IntLcl_SearchMinIndex = 0

        ''初期の検索範囲の最高インデックス
        IntLcl_SearchMaxIndex = FRef_SelectFileInfo.F_Info.Length

        ''検索範囲の最高値から最低値を引いて、検索範囲の最高インデックスを
        ''今の検索値に足したものが 検索開始インデックスですが
        ''設定後から検索するので この段階での インデックスは 0 が設定された状態で
        ''検索が開始されます
        IntLcl_InDexNo = 0
        ''検索バッファ変数を初期化
        IntLcl_BufferIndex = 0
        ''検索完了フラグを初期化します
        BlnLcl_SearchEndFlg = False
        ''検索処理のDo LOOPの開始位置
        Do
          ''二分法
          ''まず、事前に作成しているキーワード配列の中心の要素を検索キーにします
          ''検索結果から考える すべてのパターンを想定した処理を作成すると
          ''以下のような処理の流れになります
          '' (1) 検索キーと要素の中心値が同じであれば、重複を考慮した処理を行う
          '' (2) 検索キーと要素の中心値が違っていればさらに2パターン考えられる
          ''   (2)-1　配列最後(IntMaxIndex)まで値が小さい場合、要素の中心が次の
          ''　　　 検索開始となるため　IntStartIndex　の値を更新します
          ''   (2)-2　配列の最後(IntMaxIndex)まで値が大きい場合、要素の中心が次の
          ''      検索対象の最後の要素となるため、IntMaxIndex　を更新します
          ''   (1)　(2)-1 (2)-2の結果から判断するロジック
          ''     検索キーの値と要素の中心値が合っていれば、(1) のロジック
          ''     検索キーの値が配列の最小値と同じならば(2)-1のロジック
          ''     検索キー最小値より大きければ、次の検査へ
          ''     検索キーの値が最大値より小さくなった場合、(2)-2 のロジック
          ''     検索キーの値がその条件に当てはまらない場合は、検索値がなかったという 事になります
          ''      (1)で処理が本来なら、完了後抜けなければならない所を完了フラグで対応します
          ''    (2)-1,(2)-2 で処理が完了した後完了フラグを立てるのは、少しでも早く処理を
          ''    抜けるための処理です。上記条件を満たさない場合は　Do LOOP の一番上から
          ''    処理を繰り返します

          ''中心の要素を求めます
          ''不完全数列のため、最大インデックスと最小インデックスからの距離を出し、
          ''それを半分にして、左の余りを1足して、1足して左に合わせているという事です
          ''これにより偶数数列だった場合、左に大きさの中心値をずらします
          IntLcl_BufferIndex = IntLcl_SearchMinIndex + ((IntLcl_SearchMaxIndex - IntLcl_SearchMinIndex) \ 2)
          ''検索キーと要素の中心値が同じであれば
          If StrVal_SerachString.ToString = FRef_SelectFileInfo.F_Info(IntLcl_BufferIndex).Str_FolderName.ToString Then
            ''現在の複数の重複した検索キーの最小数のインデックスを
            ''選択インデックスにセットします
            IntRet_SelectIndex = IntLcl_BufferIndex
            ''一つ下の要素が重複する要素なので、次に検査する
            ''インデックスに現在のインデックスから１引いたものを加算します
            IntLcl_InDexNo = IntLcl_BufferIndex - 1
            ''重ならない場所まで繰り返し処理を行います
            Do While IntLcl_InDexNo >= 0
              ''検索キーと要素の中心値が同じであれば
              If StrVal_SerachString.ToString = FRef_SelectFileInfo.F_Info(IntLcl_InDexNo).Str_FolderName.ToString Then
                ''選択インデックスに現在のインデックスをセットします
                IntRet_SelectIndex = IntLcl_InDexNo
              Else
                ''要素の中心と検索キーは同じだが、配列の最小値を中心に
                ''持ってきていない為、誤差が生じるため。その補正をかけます
                Exit Do
              End If
              ' Neighbouring entries with the same Str_FolderName are treated as duplicates, and
              ' the lowest such index wins.
              IntLcl_InDexNo = IntLcl_InDexNo - 1
            Loop
            ''検索処理の完了フラグを立てます
            BlnLcl_SearchEndFlg = True
          Else

            ''同じでない場合、配列の最後までチェックされたかを確認します
            If IntLcl_BufferIndex = IntLcl_SearchMinIndex Then
              ''終了フラグを立てます
              BlnLcl_SearchEndFlg = True
              ' The single remaining entry's folder name differs from the key, so no entry
              ' matches.
              Exit Do
            End If
            ''検索キーの値が配列の最小値と変わらなくなった場合
            ''今の検索値の場所に配列上の最小インデックスが設定されます
            ''比較する値が小さくなった場合
            If StrVal_SerachString.ToString() < FRef_SelectFileInfo.F_Info(IntLcl_BufferIndex).Str_FolderName.ToString Then
              ''検索配置の最大数を今の場所に設定します
              ''要素の中心と検索キーは同じだが、配列の最小値を中心に
              ''持ってきていないため、誤差が生じるため。その補正をかけます
              IntLcl_SearchMaxIndex = IntLcl_BufferIndex
            Else
              ''検索の開始位置を更新します
              IntLcl_SearchMinIndex = IntLcl_BufferIndex
            End If
          End If
        Loop Until BlnLcl_SearchEndFlg = True
      End If
    Catch ex As Exception

    End Try
    ' The index refers to F_Info, not to any TreeView node collection.
    Return IntRet_SelectIndex
  End Function
  ''' ----------------------------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  ''' 　指定された文字列のインデックスを調べるメソッド
  ''' </summary>
  ''' <param name="FRef_SelectFileInfo"></param>
  ''' <param name="StrVal_SerachString"></param>
  ''' <returns></returns>
  ''' <remarks>2009/01/09追記
  '''  フォルダー名の検索の前処理としてのフォルダー名の変換ルーチン追加
  ''' </remarks>
  ''' ----------------------------------------------------------------------------------------------------------------------------------------
  Friend Function SearchTreeViewApplicationFolder(ByRef FRef_SelectFileInfo As Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FOLDE_INFO,
                                                ByVal StrVal_SerachString As String) As Integer

    ''検索に使用するインデックス（最初は-1をセットしておきます）
    Dim IntRet_SelectIndex As Integer = -1
    ''検索範囲の最低インデックス、最高インデックス
    Dim IntLcl_SearchMinIndex, IntLcl_SearchMaxIndex As Integer

    ''検索処理中のインデックスと値
    Dim IntLcl_InDexNo, IntLcl_BufferIndex As Integer

    ''検索処理完了フラグ
    Dim BlnLcl_SearchEndFlg As Boolean
    ' Identical in shape to SearchTreeViewFolder but reads Application_Info. It also compares
    ' against a transformed key rather than the caller's string.
    Try
      ''ソースが設定されていれば
      If (FRef_SelectFileInfo.Application_Info Is Nothing) = False Then
        ''検索開始インデックスの初期化
        IntLcl_SearchMinIndex = 0

        ''初期の検索範囲の最高インデックス
        IntLcl_SearchMaxIndex = FRef_SelectFileInfo.Application_Info.Length

        ''検索範囲の最高値から最低値を引いて、検索範囲の最高インデックスを
        ''今の検索値に足したものが 検索開始インデックスですが
        ''設定後から検索するので この段階での インデックスは 0 が設定された状態で
        ''検索が開始されます
        IntLcl_InDexNo = 0
        ''検索バッファ変数を初期化
        IntLcl_BufferIndex = 0
        ''検索完了フラグを初期化します
        BlnLcl_SearchEndFlg = False
        ''検索処理のDo LOOPの開始位置
        ''検索をかける前に最後の文字をチェックして無ければ\を追加する
        ''処理を書く
        Dim StrLcl_WorkSerchString As String

        ' Every comparison below uses this returned string in place of StrVal_SerachString. The
        ' Str_FolderName values in Application_Info must therefore be stored, and sorted, in the
        ' form CheckAndSetLastMark produces.
        StrLcl_WorkSerchString = CheckAndSetLastMark(StrVal_SerachString, "\")

        ' The search range is still 0 to Application_Info.Length. Only the key has changed from
        ' the generic version.
        Do
          ''二分法
          ''まず、事前に作成しているキーワード配列の中心の要素を検索キーにします
          ''検索結果から考える すべてのパターンを想定した処理を作成すると
          ''以下のような処理の流れになります
          '' (1) 検索キーと要素の中心値が同じであれば、重複を考慮した処理を行う
          '' (2) 検索キーと要素の中心値が違っていればさらに2パターン考えられる
          ''   (2)-1　配列最後(IntMaxIndex)まで値が小さい場合、要素の中心が次の
          ''　　　 検索開始となるため　IntStartIndex　の値を更新します
          ''   (2)-2　配列の最後(IntMaxIndex)まで値が大きい場合、要素の中心が次の
          ''      検索対象の最後の要素となるため、IntMaxIndex　を更新します
          ''   (1)　(2)-1 (2)-2の結果から判断するロジック
          ''     検索キーの値と要素の中心値が合っていれば、(1) のロジック
          ''     検索キーの値が配列の最小値と同じならば(2)-1のロジック
          ''     検索キー最小値より大きければ、次の検査へ
          ''     検索キーの値が最大値より小さくなった場合、(2)-2 のロジック
          ''     検索キーの値がその条件に当てはまらない場合は、検索値がなかったという 事になります
          ''      (1)で処理が本来なら、完了後抜けなければならない所を完了フラグで対応します
          ''    (2)-1,(2)-2 で処理が完了した後完了フラグを立てるのは、少しでも早く処理を
          ''    抜けるための処理です。上記条件を満たさない場合は　Do LOOP の一番上から
          ''    処理を繰り返します

          ''中心の要素を求めます
          ''不完全数列のため、最大インデックスと最小インデックスからの距離を出し、
          ''それを半分にして、左の余りを1足して、1足して左に合わせているという事です
          ''これにより偶数数列だった場合、左に大きさの中心値をずらします
          IntLcl_BufferIndex = IntLcl_SearchMinIndex + ((IntLcl_SearchMaxIndex - IntLcl_SearchMinIndex) \ 2)
          ''検索キーと要素の中心値が同じであれば
          If StrLcl_WorkSerchString.ToString = FRef_SelectFileInfo.Application_Info(IntLcl_BufferIndex).Str_FolderName.ToString Then
            ''現在の複数の重複した検索キーの最小数のインデックスを
            ''選択インデックスにセットします
            IntRet_SelectIndex = IntLcl_BufferIndex
            ''一つ下の要素が重複する要素なので、次に検査する
            ''インデックスに現在のインデックスから１引いたものを加算します
            IntLcl_InDexNo = IntLcl_BufferIndex - 1
            ''重ならない場所まで繰り返し処理を行います
            Do While IntLcl_InDexNo >= 0
              ''検索キーと要素の中心値が同じであれば
              If StrLcl_WorkSerchString.ToString = FRef_SelectFileInfo.Application_Info(IntLcl_InDexNo).Str_FolderName.ToString Then
                ''選択インデックスに現在のインデックスをセットします
                IntRet_SelectIndex = IntLcl_InDexNo
              Else
                ''要素の中心と検索キーは同じだが、配列の最小値を中心に
                ''持ってきていない為、誤差が生じるため。その補正をかけます
                Exit Do
              End If
              ' Duplicate folder names are collapsed to the lowest index, using the same
              ' transformed key.
              IntLcl_InDexNo = IntLcl_InDexNo - 1
            Loop
            ''検索処理の完了フラグを立てます
            BlnLcl_SearchEndFlg = True
          Else

            ''同じでない場合、配列の最後までチェックされたかを確認します
            If IntLcl_BufferIndex = IntLcl_SearchMinIndex Then
              ''終了フラグを立てます
              BlnLcl_SearchEndFlg = True
              ' Reaching a one-element range with no match means the transformed key is absent
              ' from Application_Info.
              Exit Do
            End If
            ''検索キーの値が配列の最小値と変わらなくなった場合
            ''今の検索値の場所に配列上の最小インデックスが設定されます
            ''比較する値が小さくなった場合
            If StrLcl_WorkSerchString.ToString() < FRef_SelectFileInfo.Application_Info(IntLcl_BufferIndex).Str_FolderName.ToString Then
              ''検索配置の最大数を今の場所に設定します
              ''要素の中心と検索キーは同じだが、配列の最小値を中心に
              ''持ってきていないため、誤差が生じるため。その補正をかけます
              IntLcl_SearchMaxIndex = IntLcl_BufferIndex
            Else
              ''検索の開始位置を更新します
              IntLcl_SearchMinIndex = IntLcl_BufferIndex
            End If
          End If
        Loop Until BlnLcl_SearchEndFlg = True
      End If
    Catch ex As Exception

    End Try
    ' The result is -1 when Application_Info is Nothing, when no entry matches, or when any
    ' comparison throws.
    Return IntRet_SelectIndex
  End Function
#End Region

End Module
