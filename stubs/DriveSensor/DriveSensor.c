/*
 * Stand-in for DriveSensor.exe, the device-side sensor program, which is not rebuilt here.
 * It only stays running until it is stopped, so that dsmWatcher finds it alive; its log
 * lines (logLI.<user>) are written by hand or by a test.
 */
#include <unistd.h>

int main(void)
{
    for (;;)
        pause();
}
