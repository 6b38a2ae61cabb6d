Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes.LanguageEx
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.MeasureValueConverter
Imports DALDATOR.Core.UPP
Namespace Classes
End Namespace
