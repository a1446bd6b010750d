Option Strict Off
Option Explicit On


''' <summary>
''' Holds only its name constant. A module is shared, so any object variable added here lives as
''' long as the application, as the note below warns.
''' </summary>
Module modDataManagement

	''' <summary>
	''' Module name string. It is held as a constant so it cannot change at run time.
	''' </summary>
	Private Const mcMODULE_NAME As String = "modDataManagement"

	'**********************************************************************************************/
	'* Note: Recommended practice is to create a class or module-level variable only when
	'*       necessary, and to destroy the object as soon as it is no longer needed. A module-
	'*       level object variable (defined in a BAS module or the General section of a form or
	'*       other class) will remain in scope for the life of the form or class instance, and
	'*       will also retain any value you assign to it. This reduces the amount of memory
	'*       available to other applications, and increases resource contention, as well as the
	'*       possibility that the object will change in some unexpected way. As soon as you no
	'*       longer need any value assigned to an object variable, assign the value Nothing to
	'*       it and allow the resources it references to be cleaned up.
	'*
	'* Note: Use class- and module-level object references only when absolutely required, and
	'*       always know in which module or class your code will insert or remove this reference.
	'*       Code to insert or remove this reference may need to be added to the class_initialize
	'*       or class_terminate event.
	'*
	'**********************************************************************************************/
	'
End Module
