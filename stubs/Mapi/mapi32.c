/* Stand-in for MAPI32.DLL, the Windows Simple MAPI library: MAPISendMail writes the message it is given
   (recipients, subject, text, attached files) to a text file in the folder named by MAPI_OUTBOX (default
   /tmp/mapi-outbox) instead of handing it to a mail client. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <sys/stat.h>
#include <sys/time.h>
#include <unistd.h>

typedef struct { uint32_t reserved, recipClass; char *name, *address; uint32_t eidSize; void *entryID; } MapiRecipDesc;
typedef struct { uint32_t reserved, flags, position; char *pathName, *fileName; void *fileType; } MapiFileDesc;
typedef struct {
    uint32_t reserved; char *subject, *noteText, *messageType, *dateReceived, *conversationID;
    uint32_t flags; MapiRecipDesc *originator; uint32_t recipCount; MapiRecipDesc *recips;
    uint32_t fileCount; MapiFileDesc *files;
} MapiMessage;

static const char *s(const char *text) { return text ? text : ""; }

uint32_t MAPISendMail(uintptr_t session, uintptr_t uiParam, MapiMessage *message, uint32_t flags, uint32_t reserved)
{
    static const char *classes[] = { "From", "To", "Cc", "Bcc" };
    const char *folder = getenv("MAPI_OUTBOX") ? getenv("MAPI_OUTBOX") : "/tmp/mapi-outbox";
    char path[4096];
    struct timeval now;
    FILE *file;
    uint32_t i;

    if (message == NULL) return 2; /* MAPI_E_FAILURE */
    mkdir(folder, 0777);
    gettimeofday(&now, NULL);
    snprintf(path, sizeof path, "%s/%ld%06ld_%d.txt", folder, (long)now.tv_sec, (long)now.tv_usec, (int)getpid());
    if ((file = fopen(path, "w")) == NULL) return 2;
    for (i = 0; i < message->recipCount; i++)
        fprintf(file, "%s: %s <%s>\n", classes[message->recips[i].recipClass & 3], s(message->recips[i].name), s(message->recips[i].address));
    fprintf(file, "Subject: %s\n", s(message->subject));
    for (i = 0; i < message->fileCount; i++)
        fprintf(file, "Attachment: %s\n", s(message->files[i].pathName));
    fprintf(file, "\n%s\n", s(message->noteText));
    fclose(file);
    return 0; /* SUCCESS_SUCCESS */
}
