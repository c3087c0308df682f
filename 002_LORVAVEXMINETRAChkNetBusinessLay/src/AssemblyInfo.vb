Imports System.Reflection


' Las características de configuración del ensamblado se controlan mediante el siguiente grupo de atributos, 
' que indican de forma global los valores asociados al ensamblado.
' Para cambiar valores, modifique los valores asociados a estos atributos.

' Revise los valores de los atributos del ensamblado
<Assembly: AssemblyVersion("5.2.2.6")>
