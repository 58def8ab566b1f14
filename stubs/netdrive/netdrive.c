/* Stand-in da unidade de rede do Wuala: biblioteca para LD_PRELOAD que envolve statfs/statfs64
   e informa o tipo NFS para o único ponto de montagem nomeado em $NETWORK_DRIVE; o resto
   (tamanhos, espaço livre) é o do sistema de arquivos real. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdlib.h>
#include <string.h>
#include <sys/vfs.h>

#define NFS_SUPER_MAGIC 0x6969

static int unidade(const char *path)
{
    const char *rede = getenv("NETWORK_DRIVE");
    return rede && path && strcmp(path, rede) == 0;
}

int statfs(const char *path, struct statfs *buf)
{
    int (*real)(const char *, struct statfs *) = (int (*)(const char *, struct statfs *))dlsym(RTLD_NEXT, "statfs");
    int r = real(path, buf);
    if (r == 0 && unidade(path))
        buf->f_type = NFS_SUPER_MAGIC;
    return r;
}

int statfs64(const char *path, struct statfs64 *buf)
{
    int (*real)(const char *, struct statfs64 *) = (int (*)(const char *, struct statfs64 *))dlsym(RTLD_NEXT, "statfs64");
    int r = real(path, buf);
    if (r == 0 && unidade(path))
        buf->f_type = NFS_SUPER_MAGIC;
    return r;
}
