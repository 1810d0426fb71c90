/* Stand-in for ws2_32.dll's connect and WSAGetLastError, which SocketStreams.SocketStream.Poll
   calls. connect runs Linux's connect on the socket's handle (its file descriptor) with the
   address bytes (laid out as Linux's sockaddr_in); WSAGetLastError gives the error it left as
   the Windows code: 10035 for a connect still in progress, 10047 for an address family not
   supported, 10000 plus Linux's errno for any other. Mapped by src/App.config; setup builds it
   as stubs/libws2_32.so. */
#include <errno.h>
#include <unistd.h>
#include <sys/syscall.h>

static __thread int last_error;

int connect(long handle, const void *address, int length)
{
    long result = syscall(SYS_connect, (int)handle, address, length);
    last_error = result == 0 ? 0 : errno;
    return result == 0 ? 0 : -1;
}

int WSAGetLastError(void)
{
    switch (last_error) {
    case 0:
        return 0;
    case EINPROGRESS:
    case EAGAIN:
        return 10035;
    case EAFNOSUPPORT:
        return 10047;
    default:
        return 10000 + last_error;
    }
}
