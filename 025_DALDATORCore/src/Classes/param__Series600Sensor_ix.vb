Imports DALDATOR.Core.Enums
Imports DALDATOR.Core.Classes.LanguageEx
Imports DALDATOR.Core.Structures
Imports DALDATOR.Core.Classes
Imports DALDATOR.Core.MeasureValueConverter

Namespace Classes
End Namespace
