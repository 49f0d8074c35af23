/*
 * Stand-in for UCR200.dll, the driver of the UCR200 wireless pendant, a device that cannot be had
 * here. Built with gcc into libUCR200.so beside the plug-in, where Mono finds it for
 * [DllImport("UCR200.dll")].
 *
 * The files live in the folder that UCR200_DIR names, or in the current folder:
 *   UCR200.display  written: the four display lines with their two inverse-video codes, and the
 *                   last settings, rewritten whenever they change;
 *   UCR200.keys     read: one "KEYS WHEEL" line consumed per Status poll (KEYS may be 0x...),
 *                   0 0 once the file is empty or missing.
 * Open returns the number in UCR200_OPEN, 0 when it is not set; Close and Settings return 0.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define COLUMNS 22

static char lines[4][COLUMNS + 1];
static int inverse[4][2];
static int settings[5];

static void filepath(char *out, size_t size, const char *name)
{
    const char *dir = getenv("UCR200_DIR");
    snprintf(out, size, "%s/%s", dir && *dir ? dir : ".", name);
}

static void writedisplay(void)
{
    char path[4096];
    filepath(path, sizeof path, "UCR200.display");
    FILE *f = fopen(path, "w");
    if (!f) return;
    for (int i = 0; i < 4; i++)
        fprintf(f, "|%-*s| %d %d\n", COLUMNS, lines[i], inverse[i][0], inverse[i][1]);
    fprintf(f, "settings LED %d LCD %d brightness %d channel %d region %d\n",
            settings[0], settings[1], settings[2], settings[3], settings[4]);
    fclose(f);
}

int UCR200Settings(int LEDTime, int LCDTime, int LCDBrightness, int RFCh, int Region)
{
    int now[5] = { LEDTime, LCDTime, LCDBrightness, RFCh, Region };
    memcpy(settings, now, sizeof now);
    writedisplay();
    return 0;
}

int UCR200Display(int Line, const char *Txt, int InvStart, int InvStop)
{
    char text[COLUMNS + 1];
    if (Line < 0 || Line > 3) return 1;
    for (int i = 0; i < COLUMNS; i++)
        text[i] = (Txt[i] >= 32 && Txt[i] < 127) ? Txt[i] : ' ';
    text[COLUMNS] = 0;
    if (strcmp(text, lines[Line]) == 0 && inverse[Line][0] == InvStart && inverse[Line][1] == InvStop) return 0;
    strcpy(lines[Line], text);
    inverse[Line][0] = InvStart;
    inverse[Line][1] = InvStop;
    writedisplay();
    return 0;
}

int UCR200Open(void)
{
    const char *result = getenv("UCR200_OPEN");
    return result ? atoi(result) : 0;
}

int UCR200Close(void)
{
    return 0;
}

/* RFConnect is a C# ref bool, which Mono passes as a 4-byte int. */
int UCR200Status(int *Keyboard, int *MPG, int *RFConnect, int *RFSignal)
{
    char path[4096], first[256] = "";
    filepath(path, sizeof path, "UCR200.keys");
    *Keyboard = 0;
    *MPG = 0;
    *RFConnect = 1;
    *RFSignal = 50;
    FILE *f = fopen(path, "r");
    if (!f) return 0;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    rewind(f);
    char *rest = calloc(size + 1, 1);
    if (fgets(first, sizeof first, f)) {
        size_t got = fread(rest, 1, size, f);
        rest[got] = 0;
    }
    fclose(f);
    if (*first) {
        char *end;
        *Keyboard = (int)strtol(first, &end, 0);
        *MPG = (int)strtol(end, NULL, 0);
        f = fopen(path, "w");
        if (f) {
            fputs(rest, f);
            fclose(f);
        }
    }
    free(rest);
    return 0;
}
