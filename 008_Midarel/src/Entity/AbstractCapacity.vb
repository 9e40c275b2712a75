' Splits capacity numbers into three consecutive bands: standard from 1 to 50000, user from 50001
' to 90000 and general from 90001 to 99999. Derived classes report their own type through the
' abstract flags and can classify a number with GetCapacityType. The shared limit functions give
' each band's inclusive bounds to callers inside the assembly. The three constants are the only
' source of the band edges, so changing one moves the classifier and the limits together.
Namespace Entity


    ''' <summary>
    ''' 容量に関するクラスの基本機能を提供します。
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class AbstractCapacity

        ''' <summary>
        ''' ユーザー型の開始番号を表します。
        ''' </summary>
        ''' <remarks></remarks>
        Friend Const StartNoUser As Integer = 50001

        ''' <summary>
        ''' 汎用の開始番号を表します。
        ''' </summary>
        ''' <remarks></remarks>
        Friend Const StartNoGeneral As Integer = 90001

        ''' <summary>
        ''' 容量機能上設定する事が出来る最大の番号を表します。
        ''' </summary>
        ''' <remarks></remarks>
        Friend Const MaxCapacityNo As Integer = 99999

#Region "公開プロパティ定義"
        ''' <summary>
        ''' 容量の種類を表す<see cref="ModelCapacityType">ModelCapacityType</see>列挙定数を取得します。
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public MustOverride ReadOnly Property CapacityType As ModelCapacityType

        ''' <summary>
        ''' 標準容量の値であるか示す値を取得します。
        ''' </summary>
        ''' <value></value>
        ''' <returns><b>true</b>：標準容量。<br/><b>false</b>：標準容量では無い。</returns>
        ''' <remarks></remarks>
        Public MustOverride ReadOnly Property IsStandardModel As Boolean

        ''' <summary>
        ''' ユーザー容量の値であるか示す値を取得します。
        ''' </summary>
        ''' <value></value>
        ''' <returns><b>true</b>：ユーザー容量。<br/><b>false</b>：ユーザー容量では無い。</returns>
        ''' <remarks></remarks>
        Public MustOverride ReadOnly Property IsUserModel As Boolean

        ''' <summary>
        ''' 汎用容量の値であるか示す値を取得します。
        ''' </summary>
        ''' <value></value>
        ''' <returns><b>true</b>：汎用容量。<br/><b>false</b>：汎用容量では無い。</returns>
        ''' <remarks></remarks>
        Public MustOverride ReadOnly Property IsGeneralModel As Boolean
#End Region

#Region "保護関数定義"
        ''' <summary>
        ''' CapacityTypeを取得する処理を提供します。
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function GetCapacityType(ByVal no As Integer) As ModelCapacityType

            ' Cases are tested top to bottom, so the higher threshold must come first: 95000
            ' matches the general case, 60000 falls to the user case, and 123 lands in standard.
            ' No range check is made here, so 0 and negative numbers are classified as standard,
            ' and numbers above 99999 as general.
            Select Case no
                Case Is >= StartNoGeneral
                    Return ModelCapacityType.General
                Case Is >= StartNoUser
                    Return ModelCapacityType.User
                Case Else
                    Return ModelCapacityType.Standard
            End Select

        End Function
#End Region

#Region "内部関数定義"
        ''' <summary>
        ''' 容量型に応じた番号下限値を取得します。
        ''' </summary>
        ''' <param name="type"><see cref="ModelCapacityType">容量種類</see>列挙定数。</param>
        ''' <returns>容量型に応じた番号下限値</returns>
        ''' <remarks></remarks>
        Friend Shared Function GetLowerLimitNo(ByVal type As ModelCapacityType) As Integer

            ' The lower bound of each band is that band's start constant; the standard band starts
            ' at 1.
            Select Case type
                Case ModelCapacityType.Standard
                    Return 1

                Case ModelCapacityType.User
                    Return AbstractCapacity.StartNoUser

                Case ModelCapacityType.General
                    Return AbstractCapacity.StartNoGeneral

            End Select

        End Function

        ''' <summary>
        ''' 容量型に応じた番号上限値を取得します。
        ''' </summary>
        ''' <param name="type"><see cref="ModelCapacityType">容量種類</see>列挙定数。</param>
        ''' <returns>容量型に応じた番号上限値</returns>
        ''' <remarks></remarks>
        Friend Shared Function GetUpperLimitNo(ByVal type As ModelCapacityType) As Integer

            ' Each upper bound is one below the next band's start, so standard ends at 50000 and
            ' user at 90000. Together with the lower limits this leaves no gaps or overlaps
            ' between bands.
            Select Case type
                Case ModelCapacityType.Standard
                    Return AbstractCapacity.StartNoUser - 1

                Case ModelCapacityType.User
                    Return AbstractCapacity.StartNoGeneral - 1

                Case ModelCapacityType.General
                    Return AbstractCapacity.MaxCapacityNo

            End Select

        End Function
#End Region

    End Class

End Namespace
