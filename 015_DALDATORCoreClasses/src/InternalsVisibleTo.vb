' 021's ImpacosiControl was built in one assembly with these classes and reaches their Friend members
' (OsiSameScalingChannel, OsiEmptyChannel, OsiChannel.SetUnique, …); it now builds as DALDATOR.Framework.Core.Osi.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("DALDATOR.Framework.Core.Osi")>
