/* Stand-in for the Xfire client (xfire.exe), the host program that the patcher restarts: a
 * native program, so that Mono lists it under the name "xfire". It runs until it is killed
 * and does nothing else. */
#include <unistd.h>

int main(void)
{
    for (;;)
        pause();
}
