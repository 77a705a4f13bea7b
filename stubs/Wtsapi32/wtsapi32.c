/* Stand-in for Windows' Wtsapi32.dll: no terminal session here, so the query fails and there is nothing to free. */
int WTSQuerySessionInformation(void *hServer, int sessionId, int infoClass, void **ppBuffer, int *pBytesReturned) { return 0; }
void WTSFreeMemory(void *memory) { }
