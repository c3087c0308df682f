' The framework tests reach the eBook engine's Friend catalogue (table naming, column types).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("ChkNet.Tests")>
