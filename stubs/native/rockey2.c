/* Stand-in for the dongle driver ROCKEY2.DLL (built as out/ROCKEY2.DLL): no dongle is attached here. */
int RY2_Find(void) { return 0; }
