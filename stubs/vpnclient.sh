#!/bin/sh
# Stands in for the VPN client that DownloadEnvoieTraite runs before and after sending
# (-url <ip> -r Users -u <user> -p <password> to connect, -url <ip> -signout to leave):
# it records each call, one line of arguments, in $VPN_LOG (default /tmp/vpnclient.log).
echo "$@" >> "${VPN_LOG:-/tmp/vpnclient.log}"
