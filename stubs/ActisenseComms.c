/*
 * Stand-in for the Actisense NMEA 2000 gateway DLL (ActisenseComms.dll), which is a device's and
 * can't be had here. It holds only the entry points DorveTix's get2000 module calls, and does the
 * gateway's work plainly: it hands out handles, reports one serial port as available, and writes
 * each NMEA 2000 message it is given as one text line to the file named by the environment
 * variable ACOMMS_BUS_FILE, so a test or a user can read what reached the bus:
 *     PGN priority source destination length data-in-hex
 * Built with gcc into libActisenseComms.so by the DorveTix build (never committed as a binary).
 */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>

#define MAXPORTS 256
#define MAXHANDLES 16
#define N2K_MAXDATA 1786
#define ES_OK 0
#define ES_PORT_CLOSED (-97)
#define ES_BAD_HANDLE (-1)

typedef struct {
    uint32_t Size;
    uint32_t Ports[MAXPORTS];
    int32_t PortStatus[MAXPORTS]; /* 0 available, 1 unavailable, 2 open */
} sPortEnum;

typedef struct {
    int32_t Timestamp;
    int32_t PGN;
    uint8_t Priority;
    uint8_t SrcAddr;
    uint8_t DestAddr;
    int32_t Length;
    uint8_t Data[N2K_MAXDATA];
} sN2KMsg;

static const uint32_t gatewayPort = 1;
static int handlesMade = 0;
static int openPort[MAXHANDLES + 1];     /* 0 while the handle's port is closed */
static uint32_t logMask[MAXHANDLES + 1];

static int validHandle(int handle) { return handle >= 1 && handle <= handlesMade; }

int ACommsEnumerateSerialPorts(sPortEnum *ports)
{
    int open = 0;
    for (int h = 1; h <= handlesMade; h++)
        if (openPort[h] == (int)gatewayPort) open = 1;
    ports->Size = 1;
    ports->Ports[0] = gatewayPort;
    ports->PortStatus[0] = open ? 2 : 0;
    return ES_OK;
}

int ACommsCreate(int *handle)
{
    if (handlesMade >= MAXHANDLES) return ES_BAD_HANDLE;
    *handle = ++handlesMade;
    return ES_OK;
}

int ACommsOpen(int handle, int port, int baud)
{
    (void)baud;
    if (!validHandle(handle) || port != (int)gatewayPort) return ES_PORT_CLOSED;
    openPort[handle] = port;
    return ES_OK;
}

int ACommsN2K_Write(int handle, const sN2KMsg *msg)
{
    const char *path = getenv("ACOMMS_BUS_FILE");
    if (!validHandle(handle) || openPort[handle] == 0) return ES_PORT_CLOSED;
    if (msg->Length < 0 || msg->Length > N2K_MAXDATA) return ES_BAD_HANDLE;
    if (path == NULL || *path == '\0') return ES_OK; /* nowhere to show the bus: the message is dropped */
    FILE *bus = fopen(path, "a");
    if (bus == NULL) return ES_PORT_CLOSED;
    fprintf(bus, "%d %u %u %u %d ", msg->PGN, msg->Priority, msg->SrcAddr, msg->DestAddr, msg->Length);
    for (int i = 0; i < msg->Length; i++) fprintf(bus, "%02X", msg->Data[i]);
    fputc('\n', bus);
    fclose(bus);
    return ES_OK;
}

int ACommsLog_Enable(int handle, char *fileStem, uint32_t enableMask)
{
    (void)fileStem;
    if (!validHandle(handle)) return ES_BAD_HANDLE;
    logMask[handle] = enableMask;
    return ES_OK;
}
