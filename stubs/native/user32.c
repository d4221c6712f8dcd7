/* Stand-in for user32.dll's keybd_event (Windows' keyboard input): there is no Windows input
 * queue here. Each call appends "key=0xVK flags=0xFLAGS" to the file named by the environment
 * variable USER32_KEY_LOG; unset means the key press goes nowhere. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>

void keybd_event(unsigned char virtualKey, unsigned char scanCode, uint32_t flags, void *extraInfo)
{
    const char *logPath = getenv("USER32_KEY_LOG");
    (void)scanCode; (void)extraInfo;
    if (!logPath || !*logPath) return;
    FILE *log = fopen(logPath, "a");
    if (!log) return;
    fprintf(log, "key=0x%02X flags=0x%X\n", virtualKey, flags);
    fclose(log);
}
