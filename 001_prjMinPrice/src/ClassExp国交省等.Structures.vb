' Private value-type records that hold the class's expense calculation state. Groups cover
' calculation modes, correction amounts, rate components, resulting and target prices, formula
' text, selectable rate entries, six-slot ranges and an amount-correction setting. Outer
' structures such as mtypeExpPer and mtypeExpHosei nest one sub-structure per expense category, so
' a category's values travel together. Because these are Structures, assignment copies every
' field, nested ones included, and changing a copy leaves the source untouched. Decimal fields
' start at 0, Boolean at False and String at Nothing until assigned.
Partial Class ClassExp国交省等
    ''' <summary>
    ''' Each category carries its own genumExpCalcMode, and an unassigned field holds the enum's
    ''' zero value.
    ''' </summary>
    Private Structure mtypeExpCalcMode
        Public 共通仮設費 As genumExpCalcMode
        Public ImageUp As genumExpCalcMode
        Public 現場管理費 As genumExpCalcMode
        Public 一般管理費 As genumExpCalcMode
        Public 技術者間接費 As genumExpCalcMode
        Public 機器管理費 As genumExpCalcMode
    End Structure
    ''' <summary>
    ''' 処分費 differs from the other three categories: it holds amounts and a target base rather than
    ''' a 補正額 total.
    ''' </summary>
    Private Structure mtypeExpHosei
        Public 共通仮設費 As mtypeExpHosei共通仮設費
        Public 現場管理費 As mtypeExpHosei現場管理費
        Public 一般管理費 As mtypeExpHosei一般管理費
        Public 処分費 As mtypeExpHosei処分費
    End Structure
    ''' <summary>
    ''' 補正額 sits beside the component amounts, and nothing here computes it from them, so it must be
    ''' kept consistent wherever the parts change.
    ''' </summary>
    Private Structure mtypeExpHosei一般管理費
        Public 機器単体費 As Decimal
        Public 土壌調査等費 As Decimal
        Public 現場発生材 As Decimal
        Public 補正額 As Decimal
    End Structure
    ''' <summary>
    ''' This category has the most components, including 桁等購入 and 事業損失防止費, which 現場管理費 lacks.
    ''' </summary>
    Private Structure mtypeExpHosei共通仮設費
        Public 支給品 As Decimal
        Public 桁等購入 As Decimal
        Public 事業損失防止費 As Decimal
        Public 機器単体費 As Decimal
        Public 工場製作原価 As Decimal
        Public 土壌調査等費 As Decimal
        Public 現場発生材 As Decimal
        Public 管材費 As Decimal
        Public 補正額 As Decimal
    End Structure
    Private Structure mtypeExpHosei処分費
        Public 直工内処分費 As Decimal
        Public 共仮内処分費 As Decimal
        Public 処分費額 As Decimal
        Public 対象額 As Decimal
    End Structure
    Private Structure mtypeExpHosei現場管理費
        Public 支給品 As Decimal
        Public 機器単体費 As Decimal
        Public 工場製作原価 As Decimal
        Public 土壌調査等費 As Decimal
        Public 現場発生材 As Decimal
        Public 管材費 As Decimal
        Public 補正額 As Decimal
    End Structure
    ''' <summary>
    ''' 全体率 is stored next to its component rates, so it is not derived from the components here.
    ''' </summary>
    Private Structure mtypeExpPer
        Public 共通仮設費 As mtypeExpPer共通仮設費
        Public 現場管理費 As mtypeExpPer現場管理費
        Public 一般管理費 As mtypeExpPer一般管理費
        Public ImageUp As mtypeExpPerImageUp
        Public 機器間接費 As mtypeExpPer機器間接費
    End Structure
    ''' <summary>
    ''' This category has no 全体率, and its equipment management rate is split into 基本 and 全体 values
    ''' plus a 補正 value.
    ''' </summary>
    Private Structure mtypeExpPer機器間接費
        Public 技術者間接費 As Decimal
        Public 技術者間接費SI As Decimal
        Public 機器管理費基本 As Decimal
        Public 機器管理費全体 As Decimal
        Public 機器管理補正 As Decimal
    End Structure
    Private Structure mtypeExpPerImageUp
        Public 全体率 As Decimal
        Public 基本率 As Decimal
        Public 工事場所区分 As Decimal
    End Structure
    Private Structure mtypeExpPer一般管理費
        Public 全体率 As Decimal
        Public 基本率 As Decimal
        Public 前払金 As Decimal
        Public 契約保証 As Decimal
    End Structure
    Private Structure mtypeExpPer共通仮設費
        Public 全体率 As Decimal
        Public 工種区分 As Decimal
        Public 工事場所区分 As Decimal
        Public 海上輸送 As Decimal
        Public 維持補正 As Decimal
        Public 大都市補正 As Decimal
        Public 被災地労働 As Decimal
        Public 市街地特別 As Decimal
    End Structure
    Private Structure mtypeExpPer現場管理費
        Public 全体率 As Decimal
        Public 工種区分 As Decimal
        Public 工事場所区分 As Decimal
        Public 時期補正 As Decimal
        Public 砂防補正 As Decimal
        Public 大都市補正 As Decimal
        Public 被災地労働 As Decimal
        Public 市街地特別 As Decimal
    End Structure
    ''' <summary>
    ''' Holds one Decimal per price level from 直接工事費 through 消費税 and 工事費, which keeps base-10 money
    ''' amounts exact.
    ''' </summary>
    Private Structure mtypeExpPrice
        Public 直接工事費 As Decimal
        Public 共通仮設費 As Decimal
        Public ImageUp As Decimal
        Public 純工事費 As Decimal
        Public 現場管理費 As Decimal
        Public 機器間接費 As Decimal
        Public 技術者間接費 As Decimal
        Public 機器管理費 As Decimal
        Public 工事原価 As Decimal
        Public 一般管理費 As Decimal
        Public 工事価格 As Decimal
        Public 消費税 As Decimal
        Public 工事費 As Decimal
    End Structure
    ''' <summary>
    ''' Holds only the base amounts, a subset of the mtypeExpPrice levels, plus 機器単体費, which
    ''' mtypeExpPrice has no field for.
    ''' </summary>
    Private Structure mtypeExpTargetPrice
        Public 直接工事費 As Decimal
        Public ImageUp As Decimal
        Public 純工事費 As Decimal
        Public 工事原価 As Decimal
        Public 機器単体費 As Decimal
    End Structure
    Private Structure mtypeExp式
        Public 共通仮設費 As mtypeExp式Detail
        Public ImageUp As mtypeExp式Detail
        Public 現場管理費 As mtypeExp式Detail
        Public 一般管理費 As mtypeExp式Detail
        Public 技術者間接費 As mtypeExp式Detail
        Public 機器管理費 As mtypeExp式Detail
    End Structure
    ''' <summary>
    ''' Both strings are Nothing until set, so readers should allow for Nothing as well as an empty
    ''' string.
    ''' </summary>
    Private Structure mtypeExp式Detail
        Public 計算式 As String
        Public 説明 As String
    End Structure
    Private Structure mtypemDispDetail
        Public Value As Boolean
        Public Name1 As String
        Public Name2 As String
    End Structure
    ''' <summary>
    ''' Used is separate from Value, so an entry whose Value is 0 is told apart from an unset one
    ''' only through Used.
    ''' </summary>
    Private Structure mtypemnExpDetail
        Public Used As Boolean
        Public Value As Integer
        Public Name As String
    End Structure
    Private Structure mtypemnExpImageUp
        Public 基本率 As mtypemnExpDetail
        Public 工事場所区分 As mtypemnExpDetail
    End Structure
    Private Structure mtypemnExp一般管理費
        Public 基本率 As mtypemnExpDetail
        Public 前払金 As mtypemnExpDetail
        Public 契約保証 As mtypemnExpDetail
    End Structure
    Private Structure mtypemnExp共通仮設費
        Public 工種区分 As mtypemnExpDetail
        Public 工事場所区分 As mtypemnExpDetail
        Public 海上輸送 As mtypemnExpDetail
        Public 維持補正 As mtypemnExpDetail
        Public 大都市補正 As mtypemnExpDetail
        Public 被災地労働 As mtypemnExpDetail
        Public 市街地特別 As mtypemnExpDetail
    End Structure
    ''' <summary>
    ''' This group holds an entry for 機器間接費 itself as well as its parts, unlike mtypeExpPer機器間接費,
    ''' which holds rates only.
    ''' </summary>
    Private Structure mtypemnExp機器間接費
        Public 機器間接費 As mtypemnExpDetail
        Public 技術者間接費 As mtypemnExpDetail
        Public 機器管理費 As mtypemnExpDetail
        Public 機器管理補正 As mtypemnExpDetail
    End Structure
    Private Structure mtypemnExp現場管理費
        Public 工種区分 As mtypemnExpDetail
        Public 工事場所区分 As mtypemnExpDetail
        Public 時期補正 As mtypemnExpDetail
        Public 砂防補正 As mtypemnExpDetail
        Public 大都市補正 As mtypemnExpDetail
        Public 被災地労働 As mtypemnExpDetail
        Public 市街地特別 As mtypemnExpDetail
    End Structure
    ''' <summary>
    ''' Mirrors the mtypeExpPrice levels up to 工事価格, without 消費税 or 工事費, and adds the 合算 flag.
    ''' </summary>
    Private Structure mtype合算
        Public 合算 As Boolean
        Public 直接工事費 As Decimal
        Public 共通仮設費 As Decimal
        Public ImageUp As Decimal
        Public 純工事費 As Decimal
        Public 現場管理費 As Decimal
        Public 機器間接費 As Decimal
        Public 技術者間接費 As Decimal
        Public 機器管理費 As Decimal
        Public 工事原価 As Decimal
        Public 一般管理費 As Decimal
        Public 工事価格 As Decimal
    End Structure
    ''' <summary>
    ''' Covers only three categories, with no ImageUp or equipment fields.
    ''' </summary>
    Private Structure mtype積上
        Public 共通仮設費 As Decimal
        Public 現場管理費 As Decimal
        Public 一般管理費 As Decimal
    End Structure
    Private Structure mtype経費範囲
        Public 共通仮設費 As mtype経費範囲Detail
        Public ImageUp As mtype経費範囲Detail
        Public 現場管理費 As mtype経費範囲Detail
        Public 一般管理費 As mtype経費範囲Detail
        Public 機器管理費 As mtype経費範囲Detail
    End Structure
    ''' <summary>
    ''' The six slots are positional and unnamed, so every reader and writer must use the same slot
    ''' order.
    ''' </summary>
    Private Structure mtype経費範囲Detail
        Public Field1 As Decimal
        Public Field2 As Decimal
        Public Field3 As Decimal
        Public Field4 As Decimal
        Public Field5 As Decimal
        Public Field6 As Decimal
    End Structure
    ''' <summary>
    ''' Used tells whether this correction applies; 金額, 工事価格 and 調整方法 keep their default values when
    ''' it is off.
    ''' </summary>
    Private Structure mtype金額訂正の方法
        Public Used As Boolean
        Public 金額 As Decimal
        Public 工事価格 As Decimal
        Public 調整方法 As genumExpAutoCorrectAdjustMode
    End Structure
End Class
