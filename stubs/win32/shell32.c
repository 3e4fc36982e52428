/*
 * shell32.c - a stand-in for the Windows shell32 SHGetFileInfo function, for
 * running the programs under Mono on Linux.
 *
 * Built as libshell32.so and found through LD_LIBRARY_PATH, so that
 * DllImport("shell32.dll") calls land here. There is no shell icon to give:
 * SHGetFileInfo answers 0 (failure), and the About box shows the stock icon.
 */
#include <stdint.h>

intptr_t SHGetFileInfo(const void *path, uint32_t attributes, void *info, uint32_t size,
                       uint32_t flags)
{
	(void)path; (void)attributes; (void)info; (void)size; (void)flags;
	return 0;
}

intptr_t SHGetFileInfoA(const void *path, uint32_t attributes, void *info, uint32_t size,
                        uint32_t flags)
{
	return SHGetFileInfo(path, attributes, info, size, flags);
}

intptr_t SHGetFileInfoW(const void *path, uint32_t attributes, void *info, uint32_t size,
                        uint32_t flags)
{
	return SHGetFileInfo(path, attributes, info, size, flags);
}
