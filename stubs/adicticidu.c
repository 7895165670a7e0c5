/* Stand-in for adicticidu.dll, the caller-ID device's native library: a Windows DLL for the
   device that can't be had here. The API polling demo's build makes it into libadicticidu.so
   beside APIPollingDemo.exe, where mono finds it. Only the functions the demo's window calls.
   It plays the device from the frames the device sends over its serial port, SS<line><type><data>X:
   F line count and serial number, 1 caller number, 2 ring on, 3 ring off, 4 pickup 1 or hang-up 0.
   Feed it by naming a file in the environment variable CIDU_DEVICE (a plain file that frames are
   appended to, a FIFO or a pseudo-terminal's end); each call reads what has come, without
   blocking. Devices and lines are numbered from 0: line 0 is the frames' line 1. */
#include <fcntl.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define LINES 9

static int device = -1, line_count, ring[LINES], pickup[LINES];
static char frames[256], serial_no[64], caller_id[LINES][64];

static void read_frames(void)
{
    size_t used = strlen(frames);
    ssize_t count;
    char *start, *end;

    while (device >= 0 && (count = read(device, frames + used, sizeof frames - 1 - used)) > 0) {
        frames[used + count] = 0;
        /* Bytes before SS are dropped; a frame whose X has not come yet waits for the next read. */
        while ((start = strstr(frames, "SS")) && (end = strchr(start, 'X'))) {
            int line = start[2] - '1';
            *end = 0;
            if (start[3] == 'F') {
                line_count = start[2] - '0';
                strncpy(serial_no, start + 4, sizeof serial_no - 1);
            } else if (line >= 0 && line < LINES) {
                if (start[3] == '1')
                    strncpy(caller_id[line], start + 4, sizeof caller_id[line] - 1);
                if (start[3] == '2' || start[3] == '3')
                    ring[line] = start[3] == '2';
                if (start[3] == '4' && (start[4] == '0' || start[4] == '1'))
                    pickup[line] = start[4] == '1';
                /* Ring off on a line not picked up, and a hang-up, clear its number. */
                if ((start[3] == '3' || start[3] == '4') && !pickup[line])
                    caller_id[line][0] = 0;
            }
            memmove(frames, end + 1, strlen(end + 1) + 1);
        }
        start = strstr(frames, "SS");
        used = strlen(frames);
        if (start)
            memmove(frames, start, strlen(start) + 1);
        else if (used > 0)
            memmove(frames, frames + used - 1, 2);
        used = strlen(frames);
        if (used == sizeof frames - 1)
            used = frames[0] = 0;
    }
}

static int valid(int line_id)
{
    read_frames();
    return line_id >= 0 && line_id < LINES;
}

int CIDU_StartDevice(void)
{
    const char *path = getenv("CIDU_DEVICE");
    if (device < 0 && path)
        device = open(path, O_RDONLY | O_NONBLOCK);
    read_frames();
    return device >= 0;
}

int CIDU_StopDevice(void)
{
    int was_open = device >= 0;
    if (was_open)
        close(device);
    device = -1;
    return was_open;
}

int CIDU_GetLineCount(void)
{
    read_frames();
    return line_count;
}

char *CIDU_GetDeviceSerialNo(int device_id)
{
    read_frames();
    return strdup(serial_no);
}

char *CIDU_GetCallerID(int line_id)
{
    return strdup(valid(line_id) ? caller_id[line_id] : "");
}

int CIDU_IsRing(int line_id)
{
    return valid(line_id) && ring[line_id];
}

int CIDU_IsPickup(int line_id)
{
    return valid(line_id) && pickup[line_id];
}
