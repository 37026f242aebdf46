' The program's modules (mdlMain, mdlFunctions) are Friend; its tests read and set them.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Shell.Tests")>
