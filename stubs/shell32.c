/* Stand-in for Windows' shell32.dll: SHChangeNotify tells the Windows shell that file associations changed.
   There is no such shell here, so it does nothing. Built as libshell32.so by stubs/run. */
void SHChangeNotify(unsigned int wEventId, unsigned int uFlags, void *dwItem1, void *dwItem2)
{
}
