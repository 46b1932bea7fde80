' Common.FileTools and Common.INavOptions are Friend; 036_QualeVo builds on this part's copies of
' them instead of its own.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("QualeVo")>
