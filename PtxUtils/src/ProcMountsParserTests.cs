/*
 * Tests ProcMountsParser by feeding it mount tables in the /proc/mounts layout: one mount per
 * line, with device, mount point, file system type, comma-separated options and two numeric
 * fields. The parser is built from a file path, so every test writes a constant to a fresh temp
 * file, constructs the parser on that path, and deletes the file in a finally block. The tests
 * check four results: the full record list (All), ToString, and the writable USB-drive and SD-card
 * lists. Most constants are captured mount tables from desktop and device systems, with CRLF line
 * endings.
 */
using System.IO;
using System.Linq;
using NUnit.Framework;
using PtxUtils.UnitTestHelpers;

namespace PtxUtils
{
	public class ProcMountsParserTests
	{
		/// <summary>
		/// Two records, CRLF between them and no line break after the last. The ToString test uses
		/// it because its contents are short enough to compare whole.
		/// </summary>
		private const string SmallTest = "sysfs /sys sysfs rw,nosuid,nodev,noexec,relatime 0 0\r\n" +
			"proc /proc proc rw,nosuid,nodev,noexec,relatime 0 0";
		/// <summary>
		/// Eighty-one records, one per source line, each ending in CRLF, including the last. The
		/// All test asserts 81, so the trailing CRLF must not add an empty record. Near the end are
		/// two vfat records on the same device under /mnt/media_rw: UsbDriveA mounted rw and
		/// UsbDriveB mounted ro. These two records end after the options field, with no numeric
		/// fields, yet still count toward the 81. The ext4 mount under /media is rw but is not
		/// expected among the USB drives.
		/// </summary>
		private const string TestData = "sysfs /sys sysfs rw,nosuid,nodev,noexec,relatime 0 0\r\n" +
			"proc /proc proc rw,nosuid,nodev,noexec,relatime 0 0\r\n" +
			"udev /dev devtmpfs rw,nosuid,relatime,size=8179560k,nr_inodes=2044890,mode=755 0 0\r\n" +
			"devpts /dev/pts devpts rw,nosuid,noexec,relatime,gid=5,mode=620,ptmxmode=000 0 0\r\n" +
			"tmpfs /run tmpfs rw,nosuid,noexec,relatime,size=1640872k,mode=755 0 0\r\n" +
			"/dev/sda1 / ext4 rw,relatime,errors=remount-ro,data=ordered 0 0\r\n" +
			"securityfs /sys/kernel/security securityfs rw,nosuid,nodev,noexec,relatime 0 0\r\n" +
			"tmpfs /dev/shm tmpfs rw,nosuid,nodev 0 0\r\n" +
			"tmpfs /run/lock tmpfs rw,nosuid,nodev,noexec,relatime,size=5120k 0 0\r\n" +
			"tmpfs /sys/fs/cgroup tmpfs ro,nosuid,nodev,noexec,mode=755 0 0\r\n" +
			"cgroup /sys/fs/cgroup/systemd cgroup rw,nosuid,nodev,noexec,relatime,xattr,release_agent=/lib/systemd/systemd-cgroups-agent,name=systemd 0 0\r\n" +
			"pstore /sys/fs/pstore pstore rw,nosuid,nodev,noexec,relatime 0 0\r\n" +
			"cgroup /sys/fs/cgroup/cpu,cpuacct cgroup rw,nosuid,nodev,noexec,relatime,cpu,cpuacct 0 0\r\n" +
			"cgroup /sys/fs/cgroup/freezer cgroup rw,nosuid,nodev,noexec,relatime,freezer 0 0\r\n" +
			"cgroup /sys/fs/cgroup/cpuset cgroup rw,nosuid,nodev,noexec,relatime,cpuset 0 0\r\n" +
			"cgroup /sys/fs/cgroup/memory cgroup rw,nosuid,nodev,noexec,relatime,memory 0 0\r\n" +
			"cgroup /sys/fs/cgroup/pids cgroup rw,nosuid,nodev,noexec,relatime,pids 0 0\r\n" +
			"cgroup /sys/fs/cgroup/net_cls,net_prio cgroup rw,nosuid,nodev,noexec,relatime,net_cls,net_prio 0 0\r\n" +
			"cgroup /sys/fs/cgroup/perf_event cgroup rw,nosuid,nodev,noexec,relatime,perf_event 0 0\r\n" +
			"cgroup /sys/fs/cgroup/devices cgroup rw,nosuid,nodev,noexec,relatime,devices 0 0\r\n" +
			"cgroup /sys/fs/cgroup/blkio cgroup rw,nosuid,nodev,noexec,relatime,blkio 0 0\r\n" +
			"cgroup /sys/fs/cgroup/hugetlb cgroup rw,nosuid,nodev,noexec,relatime,hugetlb 0 0\r\n" +
			"systemd-1 /proc/sys/fs/binfmt_misc autofs rw,relatime,fd=37,pgrp=1,timeout=0,minproto=5,maxproto=5,direct 0 0\r\n" +
			"debugfs /sys/kernel/debug debugfs rw,relatime 0 0\r\n" +
			"mqueue /dev/mqueue mqueue rw,relatime 0 0\r\n" +
			"hugetlbfs /dev/hugepages hugetlbfs rw,relatime 0 0\r\n" +
			"tracefs /sys/kernel/debug/tracing tracefs rw,relatime 0 0\r\n" +
			"fusectl /sys/fs/fuse/connections fusectl rw,relatime 0 0\r\n" +
			"/dev/loop0 /snap/ghex-udt/1 squashfs ro,relatime 0 0\r\n" +
			"/dev/loop8 /snap/anbox-installer/12 squashfs ro,nodev,relatime 0 0\r\n" +
			"/dev/loop1 /snap/snapweb/300 squashfs ro,nodev,relatime 0 0\r\n" +
			"/dev/loop10 /snap/snappy-debug/24 squashfs ro,relatime 0 0\r\n" +
			"/dev/loop5 /snap/hello/x1 squashfs ro,relatime 0 0\r\n" +
			"/dev/loop3 /snap/core/2462 squashfs ro,nodev,relatime 0 0\r\n" +
			"/dev/loop15 /snap/anbox-installer/11 squashfs ro,nodev,relatime 0 0\r\n" +
			"/dev/loop2 /snap/anbox-installer/17 squashfs ro,nodev,relatime 0 0\r\n" +
			"/dev/loop4 /snap/hello-world/27 squashfs ro,relatime 0 0\r\n" +
			"/dev/loop7 /snap/snapweb/199 squashfs ro,relatime 0 0\r\n" +
			"/dev/loop13 /snap/anbox/18 squashfs ro,nodev,relatime 0 0\r\n" +
			"/dev/loop11 /snap/anbox/15 squashfs ro,nodev,relatime 0 0\r\n" +
			"/dev/loop14 /snap/snapweb/207 squashfs ro,relatime 0 0\r\n" +
			"/dev/loop12 /snap/monowinformsspy/4 squashfs ro,relatime 0 0\r\n" +
			"lxd/containers/precise32 /var/lib/lxd/containers/precise32.zfs zfs rw,relatime,xattr,noacl 0 0\r\n" +
			"lxd/containers/precise64 /var/lib/lxd/containers/precise64.zfs zfs rw,relatime,xattr,noacl 0 0\r\n" +
			"lxd/containers/trusty32 /var/lib/lxd/containers/trusty32.zfs zfs rw,relatime,xattr,noacl 0 0\r\n" +
			"lxd/containers/trusty64 /var/lib/lxd/containers/trusty64.zfs zfs rw,relatime,xattr,noacl 0 0\r\n" +
			"lxd/containers/vividarm /var/lib/lxd/containers/vividarm.zfs zfs rw,relatime,xattr,noacl 0 0\r\n" +
			"lxd/containers/xenial32-test /var/lib/lxd/containers/xenial32-test.zfs zfs rw,relatime,xattr,noacl 0 0\r\n" +
			"lxd/containers/xenial32 /var/lib/lxd/containers/xenial32.zfs zfs rw,relatime,xattr,noacl 0 0\r\n" +
			"lxd/containers/xenial64-test /var/lib/lxd/containers/xenial64-test.zfs zfs rw,relatime,xattr,noacl 0 0\r\n" +
			"lxd/containers/xenial64 /var/lib/lxd/containers/xenial64.zfs zfs rw,relatime,xattr,noacl 0 0\r\n" +
			"lxd/containers/xenialarm /var/lib/lxd/containers/xenialarm.zfs zfs rw,relatime,xattr,noacl 0 0\r\n" +
			"lxd/images/1ccfd1017877ccad2d66021c86fa95fe2a74e0578e35fd4fab459364e7292842 /var/lib/lxd/images/1ccfd1017877ccad2d66021c86fa95fe2a74e0578e35fd4fab459364e7292842.zfs zfs ro,relatime,xattr,noacl 0 0\r\n" +
			"lxd/images/be4aa8e56eab681fac6553b48ce19d7f34833accc2c8ae65f140a603b8369a1d /var/lib/lxd/images/be4aa8e56eab681fac6553b48ce19d7f34833accc2c8ae65f140a603b8369a1d.zfs zfs ro,relatime,xattr,noacl 0 0\r\n" +
			"lxd/images/dfcb483c8c2033f10e7ebd34b822b732d4558ef7727310deeb6628c00ee17bd0 /var/lib/lxd/images/dfcb483c8c2033f10e7ebd34b822b732d4558ef7727310deeb6628c00ee17bd0.zfs zfs ro,relatime,xattr,noacl 0 0\r\n" +
			"lxd/images/f0960f937b8ff607eec784900714a0166517405d3974cc67f0227d1078cbf593 /var/lib/lxd/images/f0960f937b8ff607eec784900714a0166517405d3974cc67f0227d1078cbf593.zfs zfs ro,relatime,xattr,noacl 0 0\r\n" +
			"lxcfs /var/lib/lxcfs fuse.lxcfs rw,nosuid,nodev,relatime,user_id=0,group_id=0,allow_other 0 0\r\n" +
			"tmpfs /run/snapd/ns tmpfs rw,nosuid,noexec,relatime,size=1640872k,mode=755 0 0\r\n" +
			"nsfs /run/snapd/ns/anbox.mnt nsfs rw 0 0\r\n" +
			"nsfs /run/snapd/ns/snapweb.mnt nsfs rw 0 0\r\n" +
			"/dev/sda1 /var/lib/lxd/shmounts ext4 rw,relatime,errors=remount-ro,data=ordered 0 0\r\n" +
			"/dev/sda1 /var/lib/lxd/devices/xenial32/disk.home-build ext4 rw,relatime,errors=remount-ro,data=ordered 0 0\r\n" +
			"/dev/sda1 /var/lib/docker/aufs ext4 rw,relatime,errors=remount-ro,data=ordered 0 0\r\n" +
			"/dev/sda1 /var/lib/lxd/devices/xenial64/disk.home-build ext4 rw,relatime,errors=remount-ro,data=ordered 0 0\r\n" +
		"tmpfs /run/user/1000 tmpfs rw,nosuid,nodev,relatime,size=1640872k,mode=700,uid=1000,gid=1000 0 0\r\n" +
		"gvfsd-fuse /run/user/1000/gvfs fuse.gvfsd-fuse rw,nosuid,nodev,relatime,user_id=1000,group_id=1000 0 0\r\n" +
		"/dev/sda1 /var/lib/lxd/devices/xenial64-test/disk.home-build ext4 rw,relatime,errors=remount-ro,data=ordered 0 0\r\n" +
		"lxd/images/58f90cbf68927c3fc43e6ee1386446a04f3d8068c1a75a291339cb2be01dec08 /var/lib/lxd/images/58f90cbf68927c3fc43e6ee1386446a04f3d8068c1a75a291339cb2be01dec08.zfs zfs ro,relatime,xattr,noacl 0 0\r\n" +
		"lxd/images/53fe12a715d67757027a36c40bb9edbef402819a17fb3efa6d99ae72a0131e3f /var/lib/lxd/images/53fe12a715d67757027a36c40bb9edbef402819a17fb3efa6d99ae72a0131e3f.zfs zfs ro,relatime,xattr,noacl 0 0\r\n" +
		"lxd/images/8a1b5de61853d7a66c89fab48acc87411e7cbda11b6208c854bdae9af585971a /var/lib/lxd/images/8a1b5de61853d7a66c89fab48acc87411e7cbda11b6208c854bdae9af585971a.zfs zfs ro,relatime,xattr,noacl 0 0\r\n" +
		"/dev/loop17 /snap/core/2774 squashfs ro,nodev,relatime 0 0\r\n" +
		"nsfs /run/snapd/ns/core.mnt nsfs rw 0 0\r\n" +
		"lxd/images/6f2ce9776a27a40f516caa890fbd1dc9b33c08073fbb163b8ccf93f9b0c5af1b /var/lib/lxd/images/6f2ce9776a27a40f516caa890fbd1dc9b33c08073fbb163b8ccf93f9b0c5af1b.zfs zfs ro,relatime,xattr,noacl 0 0\r\n" +
		"lxd/images/e9b4cf706cf82ada8a964883257ec8451c8c6e7150bd73640cd021563000f25a /var/lib/lxd/images/e9b4cf706cf82ada8a964883257ec8451c8c6e7150bd73640cd021563000f25a.zfs zfs ro,relatime,xattr,noacl 0 0\r\n" +
		"/dev/loop16 /media/testuser/disk squashfs ro,nosuid,nodev,relatime 0 0\r\n" +
		"/dev/sdb1 /media/testuser/b31abd19-5e75-44bf-9340-32a5b605f7d4 ext4 rw,nosuid,nodev,relatime,data=ordered 0 0\r\n" +
		"/dev/loop9 /snap/core/2844 squashfs ro,nodev,relatime 0 0\r\n" +
		"/dev/block/voId/8:1 /mnt/media_rw/UsbDriveA vfat rw,dirsync,seclable,nosuid\r\n" +
		"/dev/block/voId/8:1 /mnt/media_rw/UsbDriveB vfat ro,dirsync,seclable,nosuid\r\n" +
		"/data/media /mnt/shell/emulated sdcardfs rw,seclabel,nosuid,nodev,relative,uuid=1023,gid=1023,derive=legacy,reserved=20MB 0 0\r\n" +
		"/dev/fuse /mnt/runtime/default/emulated fuse rw 0 0\r\n";

		/// <summary>
		/// SD card present and no USB device. The card's device is mounted as sdfat at
		/// /mnt/media_rw/3737-6161 and again at /mnt/secure/asec. Several sdcardfs views of
		/// /mnt/media_rw/3737-6161 appear under /mnt/runtime and /storage. The regression case
		/// expects exactly one SD card, at the /mnt/media_rw point, and zero USB drives. The last
		/// record has no trailing CRLF.
		/// </summary>
		private const string TestDataSamsungGalaxyTabAAndroid7WithSDCardButNoUSBDevice =
			"rootfs / rootfs ro,seclabel,size=849352k,nr_inodes=212338 0 0\r\n" +
			"tmpfs /dev tmpfs rw,seclabel,nosuid,relatime,size=934992k,nr_inodes=233748,mode=755 0 0\r\n" +
			"devpts /dev/pts devpts rw,seclabel,relatime,mode=600 0 0\r\n" +
			"proc /proc proc rw,relatime,gid=3009,hidepid=2 0 0\r\n" +
			"sysfs /sys sysfs rw,seclabel,relatime 0 0\r\n" +
			"selinuxfs /sys/fs/selinux selinuxfs rw,relatime 0 0\r\n" +
			"/sys/kernel/debug /sys/kernel/debug debugfs rw,seclabel,relatime 0 0\r\n" +
			"none /acct cgroup rw,relatime,cpuacct 0 0\r\n" +
			"tmpfs /mnt tmpfs rw,seclabel,relatime,size=934992k,nr_inodes=233748,mode=755,gid=1000 0 0\r\n" +
			"none /config configfs rw,relatime 0 0\r\n" +
			"tmpfs /mnt/secure tmpfs rw,seclabel,relatime,size=934992k,nr_inodes=233748,mode=700 0 0\r\n" +
			"none /dev/cpuctl cgroup rw,relatime,cpu 0 0\r\n" +
			"pstore /sys/fs/pstore pstore rw,seclabel,relatime 0 0\r\n" +
			"/dev/block/platform/13540000.dwmmc0/by-name/SYSTEM /system ext4 ro,seclabel,relatime,norecovery 0 0\r\n" +
			"/dev/block/platform/13540000.dwmmc0/by-name/CACHE /cache ext4 rw,seclabel,nosuid,nodev,noatime,journal_checksum,journal_async_commit,noauto_da_alloc 0 0\r\n" +
			"/dev/block/platform/13540000.dwmmc0/by-name/EFS /efs ext4 rw,seclabel,nosuid,nodev,noatime,discard,journal_checksum,journal_async_commit,noauto_da_alloc,data=ordered 0 0\r\n" +
			"/dev/block/platform/13540000.dwmmc0/by-name/PERSDATA /persdata/absolute ext4 rw,seclabel,nosuid,nodev,noatime,journal_checksum,journal_async_commit,noauto_da_alloc 0 0\r\n" +
			"/dev/block/platform/13540000.dwmmc0/by-name/CPEFS /cpefs ext4 rw,seclabel,nosuid,nodev,noatime,data=ordered 0 0\r\n" +
			"tmpfs /storage tmpfs rw,seclabel,relatime,size=934992k,nr_inodes=233748,mode=755,gid=1000 0 0\r\n" +
			"/dev/block/dm-0 /data ext4 rw,seclabel,nosuid,nodev,noatime,journal_checksum,journal_async_commit,noauto_da_alloc 0 0\r\n" +
			"/data/knox/tmp_sdcard /mnt/knox sdcardfs rw,nosuid,nodev,relatime,mask=0077 0 0\r\n" +
			"/data/knox/sdcard /mnt/knox/default/knox-emulated sdcardfs rw,nosuid,nodev,relatime,low_uid=1000,low_gid=1000,gid=1015,multi_user,mask=0006 0 0\r\n" +
			"/data/knox/sdcard /mnt/knox/read/knox-emulated sdcardfs rw,nosuid,nodev,relatime,low_uid=1000,low_gid=1000,gid=9997,multi_user,mask=0027 0 0\r\n" +
			"/data/knox/sdcard /mnt/knox/write/knox-emulated sdcardfs rw,nosuid,nodev,relatime,low_uid=1000,low_gid=1000,gid=9997,multi_user,mask=0007 0 0\r\n" +
			"/data/knox/secure_fs/enc_media /mnt/shell/enc_media sdcardfs rw,nosuid,nodev,relatime,low_uid=1000,low_gid=1000,gid=9997,multi_user,reserved=20MB 0 0\r\n" +
			"/data/media /mnt/runtime/default/emulated sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=1015,multi_user,mask=0006,reserved=20MB 0 0\r\n" +
			"/data/media /storage/emulated sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=1015,multi_user,mask=0006,reserved=20MB 0 0\r\n" +
			"/data/media /mnt/runtime/read/emulated sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,multi_user,mask=0027,reserved=20MB 0 0\r\n" +
			"/data/media /mnt/runtime/write/emulated sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,multi_user,mask=0007,reserved=20MB 0 0\r\n" +
			"/data/knox/secure_fs/enc_user /data/enc_user ecryptfs rw,seclabel,nodev,relatime,ecryptfs_fnek_sig=02eeb4e5a9674f11,ecryptfs_sig=02eeb4e5a9674f11,userid=0,sdp_enabled,partition_id=0,ecryptfs_cipher=aes,ecryptfs_key_bytes=32,ecryptfs_passthrough,base=,label= 0 0\r\n" +
			"/mnt/shell/enc_media /mnt/shell/enc_emulated ecryptfs rw,seclabel,nodev,relatime,ecryptfs_fnek_sig=02eeb4e5a9674f11,ecryptfs_sig=02eeb4e5a9674f11,userid=0,sdp_enabled,partition_id=1,ecryptfs_cipher=aes,ecryptfs_key_bytes=32,ecryptfs_passthrough,base=,label= 0 0\r\n" +
			"/dev/block/vold/public:179,33 /mnt/media_rw/3737-6161 sdfat rw,dirsync,nosuid,nodev,noexec,noatime,nodiratime,fs=vfat:32,uid=1023,gid=1023,fmask=0007,dmask=0007,allow_utime=0020,codepage=cp437,iocharset=iso8859-1,utf8,shortname=winnt,namecase=0,delay,smart,ausize=32768,adj_hid,adj_req,symlink=0,bps=512,errors=remount-ro 0 0\r\n" +
			"/dev/block/vold/public:179,33 /mnt/secure/asec sdfat rw,dirsync,nosuid,nodev,noexec,noatime,nodiratime,fs=vfat:32,uid=1023,gid=1023,fmask=0007,dmask=0007,allow_utime=0020,codepage=cp437,iocharset=iso8859-1,utf8,shortname=winnt,namecase=0,delay,smart,ausize=32768,adj_hid,adj_req,symlink=0,bps=512,errors=remount-ro 0 0\r\n" +
			"/mnt/media_rw/3737-6161 /mnt/runtime/default/3737-6161 sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=1015,mask=0006 0 0\r\n" +
			"/mnt/media_rw/3737-6161 /storage/3737-6161 sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=1015,mask=0006 0 0\r\n" +
			"/mnt/media_rw/3737-6161 /mnt/runtime/read/3737-6161 sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,mask=0022 0 0\r\n" +
			"/mnt/media_rw/3737-6161 /mnt/runtime/write/3737-6161 sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,mask=0022 0 0";

		/// <summary>
		/// SD card present. Both vfat records for the card's device contain a CRLF inside the
		/// options field (errors=\r\nremount-ro and errors=remount\r\n-ro). A plain line split
		/// therefore yields the fragments "remount-ro 0 0" and "-ro 0 0" as extra lines. The
		/// regression case still expects one SD card, at /mnt/media_rw/extSdCard, so neither the
		/// fragments nor the /mnt/secure/asec mount may add an SD entry.
		/// </summary>
		private const string TestDataAndroid51WithSDCardIn =
			"rootfs / rootfs ro,seclabel 0 0\r\n" +
			"tmpfs /dev tmpfs rw,seclabel,nosuid,relatime,mode=755 0 0\r\n" +
			"devpts /dev/pts devpts rw,seclabel,relatime,mode=600 0 0\r\n" +
			"proc /proc proc rw,relatime 0 0\r\n" +
			"sysfs /sys sysfs rw,seclabel,relatime 0 0\r\n" +
			"selinuxfs /sys/fs/selinux selinuxfs rw,relatime 0 0\r\n" +
			"debugfs /sys/kernel/debug debugfs rw,relatime 0 0\r\n" +
			"none /acct cgroup rw,relatime,cpuacct 0 0\r\n" +
			"none /sys/fs/cgroup tmpfs rw,seclabel,relatime,mode=750,gid=1000 0 0\r\n" +
			"tmpfs /mnt/secure tmpfs rw,seclabel,relatime,mode=700 0 0\r\n" +
			"tmpfs /mnt/asec tmpfs rw,seclabel,relatime,mode=755,gid=1000 0 0\r\n" +
			"tmpfs /mnt/obb tmpfs rw,seclabel,relatime,mode=755,gid=1000 0 0\r\n" +
			"none /dev/cpuctl cgroup rw,relatime,cpu 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/SYSTEM /system ext4 ro,seclabel,relatime,data=ordered 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/userdata /data ext4 rw,seclabel,nosuid,nodev,noatime,discard,journal_checksum,journal_async_commit,noauto_da_alloc,data=ordered 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/CACHE /cache ext4 rw,seclabel,nosuid,nodev,noatime,discard,journal_checksum,journal_async_commit,noauto_da_alloc,data=ordered 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/efs /efs ext4 rw,seclabel,nosuid,nodev,noatime,discard,journal_checksum,journal_async_commit,noauto_da_alloc,data=ordered 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/prodnv /productinfo ext4 rw,seclabel,nosuid,nodev,noatime,discard,journal_checksum,journal_async_commit,noauto_da_alloc,data=ordered 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/HIDDEN /preload ext4 ro,seclabel,nosuid,nodev,relatime,data=ordered 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/persdata /persdata/absolute ext4 rw,seclabel,nosuid,nodev,relatime,data=ordered 0 0\r\n" +
			"adb /dev/usb-ffs/adb functionfs rw,relatime 0 0\r\n" +
			"/data/media /mnt/shell/emulated sdcardfs rw,seclabel,nosuid,nodev,relatime,uid=1023,gid=1023,derive=legacy,reserved=20MB 0 0\r\n" +
			"/dev/block/vold/179:129 /mnt/media_rw/extSdCard vfat rw,dirsync,seclabel,nosuid,nodev,noexec,noatime,nodiratime,uid=1023,gid=1023,fmask=0007,dmask=0007,allow_utime=0020,codepage=437,iocharset=iso8859-1,shortname=mixed,utf8,errors=\r\nremount-ro 0 0\r\n" +
			"/dev/block/vold/179:129 /mnt/secure/asec vfat rw,dirsync,seclabel,nosuid,nodev,noexec,noatime,nodiratime,uid=1023,gid=1023,fmask=0007,dmask=0007,allow_utime=0020,codepage=437,iocharset=iso8859-1,shortname=mixed,utf8,errors=remount\r\n-ro 0 0\r\n" +
			"/mnt/media_rw/extSdCard /storage/extSdCard sdcardfs rw,seclabel,nosuid,nodev,relatime,uid=1023,gid=1023,derive=unified 0 0";

		/// <summary>
		/// Same table as the SD-card-present constant above, but without the three records for the
		/// card. Nothing is mounted under /mnt/media_rw, so both expected counts are zero.
		/// </summary>
		private const string TestDataAndroid51WithoutSDCardIn =
			"rootfs / rootfs ro,seclabel 0 0\r\n" +
			"tmpfs /dev tmpfs rw,seclabel,nosuid,relatime,mode=755 0 0\r\n" +
			"devpts /dev/pts devpts rw,seclabel,relatime,mode=600 0 0\r\n" +
			"proc /proc proc rw,relatime 0 0\r\n" +
			"sysfs /sys sysfs rw,seclabel,relatime 0 0\r\n" +
			"selinuxfs /sys/fs/selinux selinuxfs rw,relatime 0 0\r\n" +
			"debugfs /sys/kernel/debug debugfs rw,relatime 0 0\r\n" +
			"none /acct cgroup rw,relatime,cpuacct 0 0\r\n" +
			"none /sys/fs/cgroup tmpfs rw,seclabel,relatime,mode=750,gid=1000 0 0\r\n" +
			"tmpfs /mnt/secure tmpfs rw,seclabel,relatime,mode=700 0 0\r\n" +
			"tmpfs /mnt/asec tmpfs rw,seclabel,relatime,mode=755,gid=1000 0 0\r\n" +
			"tmpfs /mnt/obb tmpfs rw,seclabel,relatime,mode=755,gid=1000 0 0\r\n" +
			"none /dev/cpuctl cgroup rw,relatime,cpu 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/SYSTEM /system ext4 ro,seclabel,relatime,data=ordered 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/userdata /data ext4 rw,seclabel,nosuid,nodev,noatime,discard,journal_checksum,journal_async_commit,noauto_da_alloc,data=ordered 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/CACHE /cache ext4 rw,seclabel,nosuid,nodev,noatime,discard,journal_checksum,journal_async_commit,noauto_da_alloc,data=ordered 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/efs /efs ext4 rw,seclabel,nosuid,nodev,noatime,discard,journal_checksum,journal_async_commit,noauto_da_alloc,data=ordered 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/prodnv /productinfo ext4 rw,seclabel,nosuid,nodev,noatime,discard,journal_checksum,journal_async_commit,noauto_da_alloc,data=ordered 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/HIDDEN /preload ext4 ro,seclabel,nosuid,nodev,relatime,data=ordered 0 0\r\n" +
			"/dev/block/platform/sdio_emmc/by-name/persdata /persdata/absolute ext4 rw,seclabel,nosuid,nodev,relatime,data=ordered 0 0\r\n" +
			"adb /dev/usb-ffs/adb functionfs rw,relatime 0 0\r\n" +
			"/data/media /mnt/shell/emulated sdcardfs rw,seclabel,nosuid,nodev,relatime,uid=1023,gid=1023,derive=legacy,reserved=20MB 0 0";

		/// <summary>
		/// Has an rw vfat record at /mnt/media_rw/475B-1D13, plus fuse views of that path under
		/// /mnt/runtime and /storage. Even so, the regression case expects zero SD cards and zero
		/// USB drives. Any change to the classification rules must keep this record out of both
		/// lists.
		/// </summary>
		private const string TestDataAndroid6WithoutoutSdCardOrUsbDeviceIn =
			"rootfs / rootfs ro,seclabel 0 0\r\n" +
			"tmpfs /dev tmpfs rw,seclabel,nosuid,relatime,mode=755 0 0\r\n" +
			"devpts /dev/pts devpts rw,seclabel,relatime,mode=600 0 0\r\n" +
			"none /dev/cpuctl cgroup rw,relatime,cpu 0 0\r\n" +
			"adb /dev/usb-ffs/adb functionfs rw,relatime 0 0\r\n" +
			"proc /proc proc rw,relatime 0 0\r\n" +
			"sysfs /sys sysfs rw,seclabel,relatime 0 0\r\n" +
			"selinuxfs /sys/fs/selinux selinuxfs rw,relatime 0 0\r\n" +
			"debugfs /sys/kernel/debug debugfs rw,seclabel,relatime 0 0\r\n" +
			"none /sys/fs/cgroup tmpfs rw,seclabel,relatime,mode=750,gid=1000 0 0\r\n" +
			"none /acct cgroup rw,relatime,cpuacct 0 0\r\n" +
			"tmpfs /mnt tmpfs rw,seclabel,relatime,mode=755,gid=1000 0 0\r\n" +
			"/dev/fuse /mnt/runtime/default/emulated fuse rw,nosuid,nodev,noexec,noatime,user_id=1023,group_id=1023,default_permissions,allow_other 0 0\r\n" +
			"/dev/fuse /mnt/runtime/read/emulated fuse rw,nosuid,nodev,noexec,noatime,user_id=1023,group_id=1023,default_permissions,allow_other 0 0\r\n" +
			"/dev/fuse /mnt/runtime/write/emulated fuse rw,nosuid,nodev,noexec,noatime,user_id=1023,group_id=1023,default_permissions,allow_other 0 0\r\n" +
			"/dev/block/vold/public:179,129 /mnt/media_rw/475B-1D13 vfat rw,dirsync,nosuid,nodev,noexec,relatime,uid=1023,gid=1023,fmask=0007,dmask=0007,allow_utime=0020,codepage=437,iocharset=iso8859-1,shortname=mixed,utf8,errors=remount-ro 0 0\r\n" +
			"/dev/fuse /mnt/runtime/default/475B-1D13 fuse rw,nosuid,nodev,noexec,noatime,user_id=1023,group_id=1023,default_permissions,allow_other 0 0\r\n" +
			"/dev/fuse /mnt/runtime/read/475B-1D13 fuse rw,nosuid,nodev,noexec,noatime,user_id=1023,group_id=1023,default_permissions,allow_other 0 0\r\n" +
			"/dev/fuse /mnt/runtime/write/475B-1D13 fuse rw,nosuid,nodev,noexec,noatime,user_id=1023,group_id=1023,default_permissions,allow_other 0 0\r\n" +
			"/dev/block/platform/mtk-msdc.0/11230000.MSDC0/by-name/system /system ext4 ro,seclabel,relatime,data=ordered 0 0\r\n" +
			"/dev/block/platform/mtk-msdc.0/11230000.MSDC0/by-name/userdata /data ext4 rw,seclabel,nosuid,nodev,noatime,discard,noauto_da_alloc,data=ordered 0 0\r\n" +
			"/dev/block/platform/mtk-msdc.0/11230000.MSDC0/by-name/cache /cache ext4 rw,seclabel,nosuid,nodev,noatime,discard,noauto_da_alloc,data=ordered 0 0\r\n" +
			"tmpfs /storage tmpfs rw,seclabel,relatime,mode=755,gid=1000 0 0\r\n" +
			"/dev/fuse /storage/emulated fuse rw,nosuid,nodev,noexec,noatime,user_id=1023,group_id=1023,default_permissions,allow_other 0 0\r\n" +
			"/dev/fuse /storage/475B-1D13 fuse rw,nosuid,nodev,noexec,noatime,user_id=1023,group_id=1023,default_permissions,allow_other 0 0\r\n" +
			"tmpfs /storage/self tmpfs rw,seclabel,relatime,mode=755,gid=1000 0 0";

		/// <summary>
		/// SD card and USB device both present. The SD record is sdfat on device public:179,33 at
		/// /mnt/media_rw/3737-6161. The USB record is vfat on device public:8,1 at
		/// /mnt/media_rw/0E0D-A226, near the end. Each has sdcardfs views under /mnt/runtime and
		/// /storage. The expected counts are one of each, with the /mnt/media_rw paths as their
		/// mount points.
		/// </summary>
		private const string TestDataAndroid7WithBothSdCardAndUsbdevice =
			"rootfs / rootfs ro,seclabel,size=849352k,nr_inodes=212338 0 0\r\n" +
			"tmpfs /dev tmpfs rw,seclabel,nosuid,relatime,size=934992k,nr_inodes=233748,mode=755 0 0\r\n" +
			"devpts /dev/pts devpts rw,seclabel,relatime,mode=600 0 0\r\n" +
			"none /dev/cpuctl cgroup rw,relatime,cpu 0 0\r\n" +
			"proc /proc proc rw,relatime,gid=3009,hidepid=2 0 0\r\n" +
			"sysfs /sys sysfs rw,seclabel,relatime 0 0\r\n" +
			"selinuxfs /sys/fs/selinux selinuxfs rw,relatime 0 0\r\n" +
			"/sys/kernel/debug /sys/kernel/debug debugfs rw,seclabel,relatime 0 0\r\n" +
			"pstore /sys/fs/pstore pstore rw,seclabel,relatime 0 0\r\n" +
			"none /acct cgroup rw,relatime,cpuacct 0 0\r\n" +
			"tmpfs /mnt tmpfs rw,seclabel,relatime,size=934992k,nr_inodes=233748,mode=755,gid=1000 0 0\r\n" +
			"tmpfs /mnt/secure tmpfs rw,seclabel,relatime,size=934992k,nr_inodes=233748,mode=700 0 0\r\n" +
			"tmpfs /mnt/secure/asec tmpfs rw,seclabel,relatime,size=934992k,nr_inodes=233748,mode=700 0 0\r\n" +
			"/data/knox/tmp_sdcard /mnt/knox sdcardfs rw,nosuid,nodev,relatime,mask=0077 0 0\r\n" +
			"/data/knox/sdcard /mnt/knox/default/knox-emulated sdcardfs rw,nosuid,nodev,relatime,low_uid=1000,low_gid=1000,gid=1015,multi_user,mask=0006 0 0\r\n" +
			"/data/knox/sdcard /mnt/knox/read/knox-emulated sdcardfs rw,nosuid,nodev,relatime,low_uid=1000,low_gid=1000,gid=9997,multi_user,mask=0027 0 0\r\n" +
			"/data/knox/sdcard /mnt/knox/write/knox-emulated sdcardfs rw,nosuid,nodev,relatime,low_uid=1000,low_gid=1000,gid=9997,multi_user,mask=0007 0 0\r\n" +
			"/data/knox/secure_fs/enc_media /mnt/shell/enc_media sdcardfs rw,nosuid,nodev,relatime,low_uid=1000,low_gid=1000,gid=9997,multi_user,reserved=20MB 0 0\r\n" +
			"/data/media /mnt/runtime/default/emulated sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=1015,multi_user,mask=0006,reserved=20MB 0 0\r\n" +
			"/data/media /mnt/runtime/read/emulated sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,multi_user,mask=0027,reserved=20MB 0 0\r\n" +
			"/data/media /mnt/runtime/write/emulated sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,multi_user,mask=0007,reserved=20MB 0 0\r\n" +
			"/mnt/shell/enc_media /mnt/shell/enc_emulated ecryptfs rw,seclabel,nodev,relatime,ecryptfs_fnek_sig=02eeb4e5a9674f11,ecryptfs_sig=02eeb4e5a9674f11,userid=0,sdp_enabled,partition_id=1,ecryptfs_cipher=aes,ecryptfs_key_bytes=32,ecryptfs_passthrough,base=,label= 0 0\r\n" +
			"/dev/block/vold/public:179,33 /mnt/media_rw/3737-6161 sdfat rw,dirsync,nosuid,nodev,noexec,noatime,nodiratime,fs=vfat:32,uid=1023,gid=1023,fmask=0007,dmask=0007,allow_utime=0020,codepage=cp437,iocharset=iso8859-1,utf8,shortname=winnt,namecase=0,delay,smart,ausize=32768,adj_hid,adj_req,symlink=0,bps=512,errors=remount-ro 0 0\r\n" +
			"/mnt/media_rw/3737-6161 /mnt/runtime/default/3737-6161 sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=1015,mask=0006 0 0\r\n" +
			"/mnt/media_rw/3737-6161 /mnt/runtime/read/3737-6161 sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,mask=0022 0 0\r\n" +
			"/mnt/media_rw/3737-6161 /mnt/runtime/write/3737-6161 sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,mask=0022 0 0\r\n" +
			"none /config configfs rw,relatime 0 0\r\n" +
			"/dev/block/platform/13540000.dwmmc0/by-name/SYSTEM /system ext4 ro,seclabel,relatime,norecovery 0 0\r\n" +
			"/dev/block/platform/13540000.dwmmc0/by-name/CACHE /cache ext4 rw,seclabel,nosuid,nodev,noatime,journal_checksum,journal_async_commit,noauto_da_alloc 0 0\r\n" +
			"/dev/block/platform/13540000.dwmmc0/by-name/EFS /efs ext4 rw,seclabel,nosuid,nodev,noatime,discard,journal_checksum,journal_async_commit,noauto_da_alloc,data=ordered 0 0\r\n" +
			"/dev/block/platform/13540000.dwmmc0/by-name/PERSDATA /persdata/absolute ext4 rw,seclabel,nosuid,nodev,noatime,journal_checksum,journal_async_commit,noauto_da_alloc 0 0\r\n" +
			"/dev/block/platform/13540000.dwmmc0/by-name/CPEFS /cpefs ext4 rw,seclabel,nosuid,nodev,noatime,data=ordered 0 0\r\n" +
			"/dev/block/dm-0 /data ext4 rw,seclabel,nosuid,nodev,noatime,journal_checksum,journal_async_commit,noauto_da_alloc 0 0\r\n" +
			"/data/knox/secure_fs/enc_user /data/enc_user ecryptfs rw,seclabel,nodev,relatime,ecryptfs_fnek_sig=02eeb4e5a9674f11,ecryptfs_sig=02eeb4e5a9674f11,userid=0,sdp_enabled,partition_id=0,ecryptfs_cipher=aes,ecryptfs_key_bytes=32,ecryptfs_passthrough,base=,label= 0 0\r\n" +
			"tmpfs /storage tmpfs rw,seclabel,relatime,size=934992k,nr_inodes=233748,mode=755,gid=1000 0 0\r\n" +
			"/data/media /storage/emulated sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,multi_user,mask=0007,reserved=20MB 0 0\r\n" +
			"/mnt/media_rw/3737-6161 /storage/3737-6161 sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,mask=0022 0 0\r\n" +
			"tmpfs /storage/self tmpfs rw,seclabel,relatime,size=934992k,nr_inodes=233748,mode=755,gid=1000 0 0\r\n" +
			"/dev/block/vold/public:8,1 /mnt/media_rw/0E0D-A226 vfat rw,dirsync,nosuid,nodev,noexec,noatime,nodiratime,uid=1023,gid=1023,fmask=0007,dmask=0007,allow_utime=0020,codepage=437,iocharset=iso8859-1,shortname=mixed,utf8,errors=remount-ro 0 0\r\n" +
			"/mnt/media_rw/0E0D-A226 /mnt/runtime/default/0E0D-A226 sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=1015,mask=0006 0 0\r\n" +
			"/mnt/media_rw/0E0D-A226 /mnt/runtime/read/0E0D-A226 sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,mask=0022 0 0\r\n" +
			"/mnt/media_rw/0E0D-A226 /storage/0E0D-A226 sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,mask=0022 0 0\r\n" +
			"/mnt/media_rw/0E0D-A226 /mnt/runtime/write/0E0D-A226 sdcardfs rw,nosuid,nodev,noexec,noatime,low_uid=1023,low_gid=1023,gid=9997,mask=0022 0 0";

		/// <summary>
		/// Checks that every record in the large table is returned, whatever its type or mode.
		/// </summary>
		[Test]
		public void WritableUsbMountPoints_All()
		{
			// GetTempFileName creates an empty file and returns its path. WriteAllText below then
			// overwrites it, so the parser sees only the constant's text.
			var tempFileName = Path.GetTempFileName();
			try {
				File.WriteAllText(tempFileName, TestData);

				// The parser reads from the file path it is given. That lets the tests supply any
				// mount table in place of the system one.
				var parser = new ProcMountsParser(tempFileName);
				// 81 is the number of source lines in the large constant. Lines with fewer fields,
				// and the final CRLF, must neither drop nor add a record.
				Assert.AreEqual(81, parser.All.Count());
			}
			finally
			{
				// The delete sits in finally so the temp file is removed whether the assertions
				// pass or throw. It runs inside ErrorUtils.IgnoreErrors with a message saying the
				// file might not exist.
				ErrorUtils.IgnoreErrors("Deleting files that might not exist", () =>
					{
						File.Delete(tempFileName);
					});
			}
		}

		/// <summary>
		/// Of the two vfat records on the same device under /mnt/media_rw, only the rw one is
		/// expected. The ro mount is excluded, as are the rw ext4 mount under /media and the loop
		/// and zfs mounts.
		/// </summary>
		[Test]
		public void WritableUsbMountPoints_WriteableUsbDrives_ReturnsOneItem()
		{
			var tempFileName = Path.GetTempFileName();
			try {
				File.WriteAllText(tempFileName, TestData);

				var parser = new ProcMountsParser(tempFileName);
				// ToArray gives a fixed array, so the Length check and the index below look at the
				// same items.
				var items = parser.WriteableUsbDrives.ToArray();

				Assert.AreEqual(1, items.Length);
				// Checks the mount point rather than the device. Both vfat records share one
				// device, so only the mount point tells the rw entry from the ro one.
				Assert.AreEqual("/mnt/media_rw/UsbDriveA", items[0].MountPoint);
			}
			finally
			{
				ErrorUtils.IgnoreErrors("Deleting files that might not exist", () =>
					{
						File.Delete(tempFileName);
					});
			}
		}

		/// <summary>
		/// A table with an SD card but no USB device must give an empty USB list, not the card.
		/// This guards against classifying every writable /mnt/media_rw mount as a USB drive.
		/// </summary>
		[Test]
		public void WritableUsbMountPoints_NoUsbDriveAndSDCard_ReturnsEmptyList()
		{
			var tempFileName = Path.GetTempFileName();
			try {
				File.WriteAllText(tempFileName, TestDataSamsungGalaxyTabAAndroid7WithSDCardButNoUSBDevice);

				var parser = new ProcMountsParser(tempFileName);
				var items = parser.WriteableUsbDrives.ToArray();

				// The SD card in this table is the sdfat record. The expected zero shows it must
				// not appear in the USB list.
				Assert.AreEqual(0, items.Length);
			}
			finally
			{
				ErrorUtils.IgnoreErrors("Deleting files that might not exist", () =>
					{
						File.Delete(tempFileName);
					});
			}
		}

		/// <summary>
		/// Checks that ToString reproduces the file contents of the two-record constant.
		/// </summary>
		[Test]
		public void ToString_OnSmallTest_ReturnsTheContentsOfTheMountFile()
		{
			var tempFileName = Path.GetTempFileName();
			try
			{
				File.WriteAllText(tempFileName, SmallTest);

				var parser = new ProcMountsParser(tempFileName);
				// Both sides go through RemoveNewLines, so only the record text is compared. That
				// covers the CRLF in the constant and the missing newline after its last record.
				Assert.AreEqual(SmallTest.RemoveNewLines(), parser.ToString().RemoveNewLines());
			}
			finally
			{
				ErrorUtils.IgnoreErrors("Deleting files that might not exist", () =>
					{
						File.Delete(tempFileName);
					});
			}
		}

		/// <summary>
		/// Parameters in order: table text, expected SD count, expected SD mount point, expected
		/// USB count, expected USB mount point. A null path skips that mount-point check; each null
		/// appears only where its count is 0.
		/// </summary>
		[TestCase(TestDataSamsungGalaxyTabAAndroid7WithSDCardButNoUSBDevice, 1, "/mnt/media_rw/3737-6161", 0, null, Description = "Android7 With SDCard and No USB")]
		[TestCase(TestDataAndroid51WithSDCardIn, 1, "/mnt/media_rw/extSdCard", 0, null, Description = "Android5 With SDCard No USB")]
		[TestCase(TestDataAndroid51WithoutSDCardIn, 0, null, 0, null, Description = "Android5 No SDCard No USB")]
		[TestCase(TestDataAndroid6WithoutoutSdCardOrUsbDeviceIn, 0, null, 0, null, Description = "Android6 No SDCard No USB")]
		[TestCase(TestDataAndroid7WithBothSdCardAndUsbdevice, 1, "/mnt/media_rw/3737-6161", 1, "/mnt/media_rw/0E0D-A226", Description = "Android7 With sd card and USB device.")]
		public void RegresssionTests(string testData, int expectedSDCount, string expectedSDMountPath, int expectedUSBCount, string expectedUSBMountPath)
		{
			// The same temp-file sequence as the other tests, so each case reads only its own
			// table.
			var tempFileName = Path.GetTempFileName();
			try
			{
				File.WriteAllText(tempFileName, testData);

				var parser = new ProcMountsParser(tempFileName);
				// Every case expects either zero SD cards or exactly one, so when a path is given
				// it is checked against the only element.
				var sdCards = parser.WriteableSDCards.ToArray();
				Assert.AreEqual(expectedSDCount, sdCards.Length);
				// Guarded because the cases with a count of 0 pass null. Indexing an empty array
				// would throw instead of reporting the count.
				if (expectedSDMountPath != null)
				{
					Assert.AreEqual(expectedSDMountPath, sdCards[0].MountPoint);
				}

				// The USB list is read from the same parser after the SD list. In the SD-and-USB
				// case the two lists must not share an entry: 3737-6161 is expected only among SD
				// cards and 0E0D-A226 only among USB drives.
				var usbDrives = parser.WriteableUsbDrives.ToArray();
				Assert.AreEqual(expectedUSBCount, usbDrives.Length);
				if (expectedUSBMountPath != null)
				{
					// With a count of 1, this is the only USB drive. In the SD-and-USB case it
					// must be the vfat record on device public:8,1.
					Assert.AreEqual(expectedUSBMountPath, usbDrives[0].MountPoint);
				}
			}
			finally
			{
				// The cleanup is the same for every test case, so a failed case leaves no temp
				// file behind for later cases.
				ErrorUtils.IgnoreErrors("Deleting files that might not exist", () =>
					{
						File.Delete(tempFileName);
					});
			}
		}
	}
}
