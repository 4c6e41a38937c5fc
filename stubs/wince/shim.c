/*
 * Stand-in for the file names coredll.dll, ole32.dll and oleaut32.dll that the InTheHand
 * library's DllImports load. Each name is built from this empty file and only loads libcestub.so
 * (cestub.c), which holds every function; symbol look-ups on a shim find them there, so all three
 * names share one state (three copies of one library would not).
 */
