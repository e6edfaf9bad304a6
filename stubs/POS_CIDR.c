/*
 * A stand-in for POS_CIDR.dll, the native library of a caller-ID recorder device for phone
 * lines, which can't be had here. There is no device and no sound: it reports POS_CIDR_LINES
 * lines (2 when unset), reads the device's events from the file that POS_CIDR_EVENTS names,
 * one "<line> <message>" a line, and records into empty files. Strings cross as UTF-16.
 */
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef uint16_t utf16;
typedef void (*CIDR_Callback)(int line, const utf16 *msg);

static CIDR_Callback callback;
static utf16 info[160];

static const char *lines_text(void)
{
    const char *lines = getenv("POS_CIDR_LINES");
    return lines ? lines : "2";
}

static int in_range(int line)
{
    return line >= 1 && line <= atoi(lines_text());
}

/* Widens Latin-1 text to UTF-16. */
static void widen(utf16 *out, const char *in, size_t size)
{
    size_t i;
    for (i = 0; in[i] && i + 1 < size; i++)
        out[i] = (unsigned char)in[i];
    out[i] = 0;
}

/* Narrows UTF-16 text to UTF-8. */
static void narrow(char *out, const utf16 *in, size_t size)
{
    size_t n = 0;
    for (; *in && n + 4 < size; in++) {
        if (*in < 0x80) {
            out[n++] = (char)*in;
            continue;
        }
        if (*in >= 0x800)
            out[n++] = (char)(0xE0 | *in >> 12), out[n++] = (char)(0x80 | (*in >> 6 & 0x3F));
        else
            out[n++] = (char)(0xC0 | *in >> 6);
        out[n++] = (char)(0x80 | (*in & 0x3F));
    }
    out[n] = 0;
}

const utf16 *CIDR_Info(void)
{
    char text[160];
    snprintf(text, sizeof text, "POS_CIDR stand-in, no device\r\nEvents: POS_CIDR_EVENTS\r\nLines: %.40s\r\n",
             lines_text());
    widen(info, text, sizeof info / sizeof *info);
    return info;
}

/* The device's thread: it ends at the file's end, since Mono can't exit while it runs. */
static void *feed_events(void *path)
{
    FILE *file = fopen(path, "r");
    char text[512], msg[512];
    utf16 wide[512];
    int line;
    while (file && fgets(text, sizeof text, file))
        if (sscanf(text, "%d %511[^\r\n]", &line, msg) == 2) {
            widen(wide, msg, sizeof wide / sizeof *wide);
            callback(line, wide);
        }
    if (file)
        fclose(file);
    free(path);
    return NULL;
}

int CIDR_RegisterEvent(CIDR_Callback funcPtr, int mask)
{
    const char *path = getenv("POS_CIDR_EVENTS");
    pthread_t thread;
    (void)mask;
    callback = funcPtr;
    if (path && *path && pthread_create(&thread, NULL, feed_events, strdup(path)) == 0)
        pthread_detach(thread);
    return 1;
}

int CIDR_SaveLine(int line, const utf16 *fileName, const utf16 *param)
{
    char path[1024];
    FILE *file;
    (void)param;
    if (!in_range(line))
        return 0;
    narrow(path, fileName, sizeof path);
    file = fopen(path, "wb");
    if (!file)
        return 0;
    fclose(file);
    return 1;
}

int CIDR_PlayLine(int line)
{
    return in_range(line);
}
