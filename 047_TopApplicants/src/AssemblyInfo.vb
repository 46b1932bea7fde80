' MeGlob is Friend; 034_SIPGraphicalAnalyse's analyses read the owner, user and result set that
' this part's Itf puts there.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("SIPGraphicalAnalyse")>
