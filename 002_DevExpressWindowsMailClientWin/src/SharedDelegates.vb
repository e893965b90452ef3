' Delegate names the forms and modules use for their callbacks; each is declared once here,
' with the signature its callers show.

' No argument, no result (BeginInvoke callbacks, layout and refresh hooks).
Public Delegate Sub UiCallback()
''' <summary>
''' VoidAction through LayoutTrigger share UiCallback's empty signature, but each is a distinct
''' delegate type; a lambda or AddressOf converts to any of them.
''' </summary>
Public Delegate Sub VoidAction()
Public Delegate Sub DeferredAction()
Public Delegate Sub FlushAction()
Public Delegate Sub LoadDataHandler()
Public Delegate Sub UiRefreshCallback()
Public Delegate Sub LayoutTrigger()

' One argument, one result.
Public Delegate Function XSelector(Of T, TResult)(arg As T) As TResult
''' <summary>
''' ObjectFunc and the fifteen names after it repeat XSelector's one-argument, one-result shape
''' under other names. They match Func(Of T, TResult) in shape but are not Func types.
''' </summary>
Public Delegate Function ObjectFunc(Of T, TResult)(arg As T) As TResult
Public Delegate Function StartTimeFunc(Of T, TResult)(arg As T) As TResult
Public Delegate Function TimeFunc(Of T, TResult)(arg As T) As TResult
Public Delegate Function RangeFunc(Of T, TResult)(arg As T) As TResult
Public Delegate Function CellFunc(Of T, TResult)(arg As T) As TResult
Public Delegate Function TextFunc(Of T, TResult)(arg As T) As TResult
Public Delegate Function KeyFunc(Of T, TResult)(arg As T) As TResult
Public Delegate Function RowFunc(Of T, TResult)(arg As T) As TResult
Public Delegate Function StateFunc(Of T, TResult)(arg As T) As TResult
Public Delegate Function FieldFunc(Of T, TResult)(arg As T) As TResult
Public Delegate Function IndexResolver(Of T, TResult)(arg As T) As TResult
Public Delegate Function ItemConverter(Of T, TResult)(arg As T) As TResult
Public Delegate Function KeyLabelFormatter(Of T, TResult)(arg As T) As TResult
Public Delegate Function NumberMapper(Of T, TResult)(arg As T) As TResult
Public Delegate Function TailSelector(Of T, TResult)(arg As T) As TResult
Public Delegate Function ValueConverter(Of T, TResult)(arg As T) As TResult

' No argument or two arguments, one result.
Public Delegate Function ValueGetter(Of TResult)() As TResult
''' <summary>
''' ResultFactory has the same shape as ValueGetter: no argument and one result of type TResult.
''' </summary>
Public Delegate Function ResultFactory(Of TResult)() As TResult
''' <summary>
''' IndexedFunc, MessageDataFunc and NameDefaultFunc take two arguments of independent types and
''' return TResult.
''' </summary>
Public Delegate Function IndexedFunc(Of T1, T2, TResult)(arg1 As T1, arg2 As T2) As TResult
Public Delegate Function MessageDataFunc(Of T1, T2, TResult)(arg1 As T1, arg2 As T2) As TResult
Public Delegate Function NameDefaultFunc(Of T1, T2, TResult)(arg1 As T1, arg2 As T2) As TResult

' Arguments, no result.
Public Delegate Sub WordAction(Of T)(arg As T)
''' <summary>
''' ValueAction and the one-argument actions that follow match WordAction's shape; the caller's
''' argument type fills T.
''' </summary>
Public Delegate Sub ValueAction(Of T)(arg As T)
Public Delegate Sub TextAction(Of T)(arg As T)
Public Delegate Sub SnapshotSaver(Of T)(arg As T)
Public Delegate Sub PathAction(Of T)(arg As T)
Public Delegate Sub LastLineAction(Of T)(arg As T)
Public Delegate Sub NameNotifier(Of T)(arg As T)
''' <summary>
''' FieldNameAction through TagCaptionAction take two arguments of separate types and return
''' nothing.
''' </summary>
Public Delegate Sub FieldNameAction(Of T1, T2)(arg1 As T1, arg2 As T2)
Public Delegate Sub NameObjectAction(Of T1, T2)(arg1 As T1, arg2 As T2)
Public Delegate Sub ColumnDefaultSetter(Of T1, T2)(arg1 As T1, arg2 As T2)
Public Delegate Sub GradeBanAction(Of T1, T2)(arg1 As T1, arg2 As T2)
Public Delegate Sub IdNameAction(Of T1, T2)(arg1 As T1, arg2 As T2)
Public Delegate Sub TagCaptionAction(Of T1, T2)(arg1 As T1, arg2 As T2)
''' <summary>
''' BorderAction, CellDefaultSetter and StateNameBasisAction each take three arguments and return
''' nothing.
''' </summary>
Public Delegate Sub BorderAction(Of T1, T2, T3)(arg1 As T1, arg2 As T2, arg3 As T3)
Public Delegate Sub CellDefaultSetter(Of T1, T2, T3)(arg1 As T1, arg2 As T2, arg3 As T3)
Public Delegate Sub StateNameBasisAction(Of T1, T2, T3)(arg1 As T1, arg2 As T2, arg3 As T3)
''' <summary>
''' The three four-argument actions here share one signature, so a lambda can wrap a handler written
''' for one as another.
''' </summary>
Public Delegate Sub CellFormatAction(Of T1, T2, T3, T4)(arg1 As T1, arg2 As T2, arg3 As T3, arg4 As T4)
Public Delegate Sub NumberedScheduleAction(Of T1, T2, T3, T4)(arg1 As T1, arg2 As T2, arg3 As T3, arg4 As T4)
Public Delegate Sub TimetableSlotAction(Of T1, T2, T3, T4)(arg1 As T1, arg2 As T2, arg3 As T3, arg4 As T4)
''' <summary>
''' ClassRecordAction takes six arguments, arg1 to arg6 in order, each with its own type parameter.
''' </summary>
Public Delegate Sub ClassRecordAction(Of T1, T2, T3, T4, T5, T6)(arg1 As T1, arg2 As T2, arg3 As T3, arg4 As T4, arg5 As T5, arg6 As T6)
''' <summary>
''' SlotRecordAction is the only seven-argument delegate declared here.
''' </summary>
Public Delegate Sub SlotRecordAction(Of T1, T2, T3, T4, T5, T6, T7)(arg1 As T1, arg2 As T2, arg3 As T3, arg4 As T4, arg5 As T5, arg6 As T6, arg7 As T7)
