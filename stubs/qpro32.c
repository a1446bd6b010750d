/* Stand-in for qpro32.dll, the Windows bit-handling DLL that modGeneral declares.
   Only ShiftLL is reached by the plug-in's jobs (every masked value packs its bytes with it). */

/* Shifts Value left by numbits bits (numbits 0 to 31). */
int ShiftLL(int Value, int numbits)
{
    return (int)((unsigned int)Value << numbits);
}
