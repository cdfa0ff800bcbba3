/* Stand-in for the native secret DLL Selrerix.Link64.dll (built as out/Selrerix.Link64.dll).
   The real one hands out hidden key masks and passwords; this one reveals nothing:
   every call leaves the buffer empty, so no product, licence or option code is accepted here. */
int getStr1(void *buf, void *fdate, int fsize, int shuffle) { return 0; }
int getStr2(void *buf, void *fdate, int fsize, int ref_type) { return 0; }
int getStr3(void *buf, void *fdate, int fsize, int pw_type) { return 0; }
int getStr1_2(void *buf, void *fdate, int fsize, int shuffle, int ver) { return 0; }
