/* Stand-in for the CAD platform executable's ads_queueexpr entry: it copies each queued
 * expression (UTF-16, as the platform's wide-character build takes it) into a queue that the
 * managed stand-in reads (stubs/CadPlatform/ApplicationServices.cs). Built as libacad.exe.so,
 * the name under which mono looks for "acad.exe". */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

static uint16_t **queue;
static int count;

int ads_queueexpr(const uint16_t *expression)
{
    size_t length = 0;
    while (expression[length] != 0)
        length++;
    uint16_t *copy = malloc((length + 1) * sizeof(uint16_t));
    memcpy(copy, expression, (length + 1) * sizeof(uint16_t));
    queue = realloc(queue, (count + 1) * sizeof(uint16_t *));
    queue[count++] = copy;
    return 0;
}

int queued_count(void) { return count; }

const uint16_t *queued_expression(int index) { return queue[index]; }

void queued_clear(void)
{
    for (int i = 0; i < count; i++)
        free(queue[i]);
    count = 0;
}
